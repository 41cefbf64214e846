/*
 * Computes a billing value for a client and work code, optionally narrowed by project. It takes
 * the first positive rate found in the database and scales it by the client's multiplier.
 * getBillingRate calls getMultiplier first, which stores the multiplier in a field that the rate
 * branches then read, so that order must hold. Rate and Multiplier are instance state, overwritten
 * on every call.
 */
using System;
using System.Windows.Forms;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for BillingRate.
    /// </summary>
    public class BillingRate
    {
        /// <summary>
        /// Set only by getMultiplier, and 0 on a new instance until that call succeeds.
        /// </summary>
        private float Multiplier;
        private float Rate;

        public BillingRate()
        {
        }

        #region <<general methods>>
        /// <summary>
        /// Precedence is the project rate, then the client's tier rate, then the work code's own
        /// rate, and 0 when none is positive. Each positive lookup runs twice: once to test and
        /// once to read. Example: project rate 0, tier rate 80 and multiplier 1.25 give 100. Any
        /// exception, such as one from a null argument, yields 0.
        /// </summary>
        public float getBillingRate(Client c, Project p, WorkCode wc)
        {
            try
            {               
                getMultiplier(c);
                DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();

                if (df.dbGetProjectRate(p.projectID, wc.workCodeID) > 0)
                {
                    Rate = df.dbGetProjectRate(p.projectID, wc.workCodeID);
                    return Rate * Multiplier;
                }
                else if (df.dbGetBillingTierRate(c.clientID, wc.workCodeID) > 0)
                {
                    Rate = df.dbGetBillingTierRate(c.clientID, wc.workCodeID);
                    return Rate * Multiplier;
                }
                else if (df.dbGetWorkCodeRate(wc.workCodeID) > 0)
                {
                    Rate = df.dbGetWorkCodeRate(wc.workCodeID);
                    return Rate * Multiplier;
                }
                else
                {
                    return 0;
                }
            }
            catch
            {
                return 0;
            }

        }


        /// <summary>
        /// Same chain as the project overload, but it starts at the client tier rate, so project
        /// rates are never consulted.
        /// </summary>
        public float getBillingRate(Client c, WorkCode wc)
        {
            try
            {
                getMultiplier(c);
                DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();

                if (df.dbGetBillingTierRate(c.clientID, wc.workCodeID) > 0)
                {
                    Rate = df.dbGetBillingTierRate(c.clientID, wc.workCodeID);
                    return Rate * Multiplier;
                }
                else if (df.dbGetWorkCodeRate(wc.workCodeID) > 0)
                {
                    Rate = df.dbGetWorkCodeRate(wc.workCodeID);
                    return Rate * Multiplier;
                }
                else
                {
                    return 0;
                }
            }
            catch
            {
                return 0;
            }

        }


        /// <summary>
        /// A stored multiplier of 0 or less falls back to 1.0, so an unset value leaves rates
        /// unscaled. On failure the message is shown and Multiplier keeps its previous value.
        /// </summary>
        private void getMultiplier(Client c)
        {
            try
            {
                DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
                if (df.dbGetBillingMultiplier(c.clientID) <= 0)
                {
                    Multiplier = 1.0f;
                }
                else
                {
                    Multiplier = df.dbGetBillingMultiplier(c.clientID);
                }
            }

            catch (Exception e)
            {
                MessageBox.Show(e.Message);
            }
        }
        #endregion     
    }
}
