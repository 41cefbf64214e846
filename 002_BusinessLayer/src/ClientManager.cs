/*
 * Holds Client objects in a typed list over CollectionBase's untyped store. Clients are added one
 * at a time from an ID and name, or in bulk from the contact rows that DataFactory returns.
 */
using System;
using System.Data;
using DataAccessLayer;
namespace BusinessLayer
{
	public class ClientManager : System.Collections.CollectionBase
	{
		public ClientManager()
		{
		}
        // Default Collection methods
        public bool Contains(Client item)
        {
            return List.Contains(item);
        }
        public int IndexOf(Client item)
        {
            return List.IndexOf(item);
        }

        public void CopyTo(Client[] array, int index)
        {
            List.CopyTo(array, index);
        }
        public Client this[int index]
        {
            get
            {
                return ((Client)List[index]);
            }
            set
            {
                List[index] = value;
            }
        }
		public int Add(int ClientID, string ClientName)
		{
			Client tempClient = new Client();
			tempClient.clientID = ClientID;
			tempClient.clientName = ClientName;
			return(List.Add(tempClient));
		}
		/// <summary>
		/// Appends without clearing first, so calling AddAll twice duplicates every client.
		/// </summary>
		public void AddAll()
		{
			DataTable dtblClient = new DataTable();
			DataFactory objDataFactory = new DataFactory();
			dtblClient = objDataFactory.dbGetContactInfo();
			foreach (DataRow MyRow in dtblClient.Rows)
			{
				Client tempClient = new Client();
				// The cast throws if fldContactID is null or not a boxed int.
				tempClient.clientID = (int)MyRow["fldContactID"];
				// Trim strips padding from the company name, so "Acme  " becomes "Acme".
				tempClient.clientName = MyRow["fldCompanyName"].ToString().Trim();
				List.Add(tempClient);
			}
		}
		public void Remove(Client item)
		{
			List.Remove(item);
		}
	}
}
