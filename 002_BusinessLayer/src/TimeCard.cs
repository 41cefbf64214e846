/*
 * Writes time card records. For each entry it works out the elapsed time, billable time, billing
 * rate, invoice code and pay period end date, then passes them all to the database in one call.
 * The two Create overloads differ only in whether a project takes part in the rate, the invoice
 * code and the record. The helpers each open their own DataFactory. On error most of them show a
 * message box and return a fallback of 0 or today's date, and the record call still goes ahead.
 */
using System;
using System.Data;
using System.Text;
using System.Windows.Forms;


namespace BusinessLayer
{
    /// <summary>
    /// Summary description for TimeCard.
    /// </summary>
    public class TimeCard
    {
        public TimeCard()
        {
        }


        #region <<general methods>>
        /// <summary>
        /// Returns whatever name the data layer reports. No employee is passed in, so the data
        /// layer decides which one.
        /// </summary>
        public string getEmpName()
        {
            DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
            return df.dbGetEmployeeName();
        }


        /// <summary>
        /// Arguments are evaluated left to right, so the rate, invoice code and pay period lookups,
        /// with any message boxes, all run before the insert. getTotalTime runs twice with the same
        /// inputs: once for the total and once to feed getBillableTime.
        /// </summary>
        public void Create(Client c, Project p, WorkCode wc, string Note, DateTime StartTime, DateTime EndTime, DateTime Date, bool Billable)
        {
            DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
            BillingRate br = new BillingRate();

            df.dbCreateTimeCardRecord(c.clientID, Note, StartTime, EndTime, p.projectID, wc.workCodeID, getTotalTime(StartTime, EndTime), Date,
                br.getBillingRate(c, p, wc), Billable, getInvoiceCodeID(c, p, wc), getBillableTime(getTotalTime(StartTime, EndTime), Billable), getPayPeriod(Date));
        }

        /// <summary>
        /// Project-free variant: the rate skips project rates, and both the invoice lookup and the
        /// record omit the project ID.
        /// </summary>
        public void Create(Client c, WorkCode wc, string Note, DateTime StartTime, DateTime EndTime, DateTime Date, bool Billable)
        {
            DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
            BillingRate br = new BillingRate();

            df.dbCreateTimeCardRecord(c.clientID, Note, StartTime, EndTime, wc.workCodeID, getTotalTime(StartTime, EndTime), Date,
                br.getBillingRate(c, wc), Billable, getInvoiceCodeID(c, wc), getBillableTime(getTotalTime(StartTime, EndTime), Billable), getPayPeriod(Date));
        }



        /// <summary>
        /// A lookup failure shows the message tagged getinvoiceid and stores 0 as the code.
        /// </summary>
        private int getInvoiceCodeID(Client c, Project p, WorkCode wc)
        {
            try
            {
                DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
                return df.dbGetInvoiceCodeID(c.clientID, p.projectID, wc.workCodeID);
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message + " getinvoiceid");
                return 0;
            }
        }

        private int getInvoiceCodeID(Client c, WorkCode wc)
        {
            try
            {
                DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
                return df.dbGetInvoiceCodeID(c.clientID, wc.workCodeID);
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message + " getinvoiceid");
                return 0;
            }
        }

        /// <summary>
        /// Returns the pay period end date for a card date, using the first row of the pay period
        /// settings. First the weekly ending is found: the next occurrence of the ending weekday on
        /// or after the date. That date is then adjusted by pay period type. Any failure shows a
        /// message and returns today.
        /// </summary>
        private DateTime getPayPeriod(DateTime TimeCardDate)
        {
            try
            {
                DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
                DataTable dt = new DataTable();


                dt = df.dbGetPayPeriodInfo();
                DataRow dr = dt.Rows[0];

                // An empty reference end date is fatal only for types 2 and 3, which read it
                // below; types 1 and 4 go on without it.
                if (dr["fldpayrollenddate"].ToString().Length < 1)
                {
                    if (int.Parse(dr["fldpayperiodid"].ToString()) == 2 || int.Parse(dr["fldpayperiodid"].ToString()) == 3)
                    {
                        throw new Exception("Payroll information missing in Office Tools Pro");
                    }
                }

                DateTime MyWeeklyEnding;

                // DayOfWeek counts Sunday as 0 through Saturday as 6. With ending weekday 5 and a
                // date on day 3, 5 - 3 = 2 days are added. On day 6, 5 + 7 - 6 = 6 days are added
                // to reach the next week's day 5. The column names differ here only in letter
                // case, which DataRow lookups ignore when the name is unique.
                if ((int)TimeCardDate.DayOfWeek == int.Parse(dr["fldPeriodEndingWeekDay"].ToString()))
                {
                    MyWeeklyEnding = TimeCardDate;
                }
                else if ((int)TimeCardDate.DayOfWeek > int.Parse(dr["fldperiodEndingWeekDay"].ToString()))
                {
                    MyWeeklyEnding = TimeCardDate.AddDays(double.Parse(dr["fldperiodendingweekday"].ToString()) + 7 - (int)TimeCardDate.DayOfWeek);
                }
                else
                {
                    MyWeeklyEnding = TimeCardDate.AddDays(double.Parse(dr["fldperiodendingweekday"].ToString()) - (int)TimeCardDate.DayOfWeek);
                }

                int MyMonthDiff;

                switch (int.Parse(dr["fldPayPeriodID"].ToString()))
                {
                    case 1:      //weekly
                        return MyWeeklyEnding;

                    case 2:     //biweekly
                        // Weeks an odd number apart from the reference end date belong to the next
                        // period, so one week is added. Weeks are counted in days, so the count
                        // carries on across year ends.
                        if (Math.Abs((MyWeeklyEnding - DateTime.Parse(dr["fldpayrollenddate"].ToString())).Days) / 7 % 2 == 1)
                        {
                            // Example: a weekly ending 21 days from the reference gives 21 / 7 = 3
                            // weeks, which is odd, so 7 days are added to land 28 days out. 14
                            // days gives 2 weeks and returns unchanged. Math.Abs lets dates before
                            // the reference follow the same pattern.
                            return MyWeeklyEnding.AddDays(7);
                        }
                        else
                        {
                            return MyWeeklyEnding;
                        }

                    case 3:     //semimonthly
                        // Months from the reference date, years included.
                        MyMonthDiff = (TimeCardDate.Year - DateTime.Parse(dr["fldpayrollenddate"].ToString()).Year) * 12 + TimeCardDate.Month - DateTime.Parse(dr["fldpayrollenddate"].ToString()).Month;
                        // Example: reference 15 Jan 2020 and card 10 Mar 2020 give a month
                        // difference of 2 and return 15 Mar 2020; card 20 Mar takes the else
                        // branch and gives 31 Mar. AddMonths clamps to the month's last day when
                        // the reference day does not exist there.
                        if (DateTime.Parse(dr["fldPayRollEndDate"].ToString()).Day >= TimeCardDate.Day)
                        {
                            return DateTime.Parse(dr["fldPayRollEndDate"].ToString()).AddMonths(MyMonthDiff);
                        }
                        else
                        {
                            // Later days make up the second half, which ends on the month's last day.
                            return TimeCardDate.AddDays(DateTime.DaysInMonth(TimeCardDate.Year, TimeCardDate.Month) - TimeCardDate.Day);
                        }

                    // Dates from the first begin day up to the day before the second end on that
                    // day before. Dates from the second begin day on end the day before the first
                    // begin day of next month. Earlier dates end the day before this month's first
                    // begin day. Example: begin days 1 and 16 give the 15th for the 10th, and the
                    // month's last day for the 20th.
                    case 4:    //monthly                  


                        // Both dates are built before the branch, so a begin day past the end of
                        // either month throws here and falls to the catch.
                        DateTime MyDate1 = new DateTime(TimeCardDate.AddMonths(1).Year, TimeCardDate.AddMonths(1).Month, int.Parse(dr["fldPeriod1stBegin"].ToString()));
                        DateTime MyDate2 = new DateTime(TimeCardDate.Year, TimeCardDate.Month, int.Parse(dr["fldPeriod1stBegin"].ToString()));

                        if (TimeCardDate.Day >= int.Parse(dr["fldperiod1stbegin"].ToString()) && TimeCardDate.Day < int.Parse(dr["fldPeriod2ndBegin"].ToString()))
                        {
                            return TimeCardDate.AddDays(int.Parse(dr["fldperiod2ndbegin"].ToString()) - TimeCardDate.Day - 1);
                        }
                        else if (TimeCardDate.Day >= int.Parse(dr["fldperiod1stbegin"].ToString()))
                        {
                            return (MyDate1.AddDays(-1));
                        }
                        else
                        {
                            return MyDate2.AddDays(-1);
                        }

                    default:
                        // Any other pay period type returns the current date and time, not a
                        // period end.
                        return DateTime.Now;
                }
            }



            catch (Exception e)
            {
                // Also catches the missing-payroll exception thrown above and any parse failure;
                // the fallback is today's date at midnight.
                MessageBox.Show(e.Message + " getpayperiod");
                return DateTime.Today;
            }
        }

        /// <summary>
        /// Encodes the span as hours and minutes in a decimal, not as fractional hours. 9:00 to
        /// 10:30 gives 130 / 100 = 1.30, and 22:00 to 1:15 wraps to 4:15, giving 4.15. Only the
        /// Hours and Minutes parts are used, so whole days in the span do not count.
        /// </summary>
        private float getTotalTime(DateTime StartTime, DateTime EndTime)
        {
            float TimeCardTotal;
            TimeSpan diffTime = EndTime.Subtract(StartTime);
            // An end before the start, as in an overnight shift, ends on the next day.
            if (diffTime < TimeSpan.Zero) diffTime = diffTime.Add(TimeSpan.FromDays(1));

            StringBuilder MyTimeCardTotal = new StringBuilder();

            MyTimeCardTotal.Append(diffTime.Hours);
            MyTimeCardTotal.Append(diffTime.Minutes.ToString("00"));
            TimeCardTotal = float.Parse(MyTimeCardTotal.ToString()) / 100;
            return TimeCardTotal;
        }

        /// <summary>
        /// Non-billable entries record 0 billable time; billable ones keep the full total.
        /// </summary>
        private float getBillableTime(float TotalTime, bool Billable)
        {

            try
            {
                if (Billable == true)
                {
                    return TotalTime;
                }
                else
                {
                    return 0;
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message + " getbillabletime");
                return 0;
            }
        }

        /// <summary>
        /// Returns the week number with Sunday as the first day and week 1 starting on 1 January,
        /// per the current UI culture's calendar. Errors show a message and return 0.
        /// </summary>
        private int WeekOfYear(DateTime dt)
        {

            try
            {

                return System.Globalization.CultureInfo.CurrentUICulture.Calendar.GetWeekOfYear(dt, System.Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Sunday);

            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message + " weekofyear");
                return 0;
            }
        }
        #endregion




    }
}
