/*
 * Holds a client's name and ID, and gives the name as a folder segment for the document save
 * paths.
 */
namespace BusinessLayer
{
    /// <summary>
    /// Summary description for Client.
    /// </summary>
    public class Client
    {
        #region <<Private variable declarations>>
        private string ClientName;
        private int ClientID;

        public string clientName
        {
            set { ClientName = value; }
            get { return ClientName; }
        }


        public int clientID
        {
            set { ClientID = value; }
            get { return ClientID; }
        }

        /// <summary>
        /// Appends a backslash so the result can be joined straight into a path. A null name
        /// contributes nothing.
        /// </summary>
        public string PathFriendlyClientName
        {
            get { if (ClientName != null) { return (ClientName +@"\"); } else { return ""; } }
        }
        #endregion

    }
}
