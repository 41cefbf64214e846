// Stand-in for Office: Outlook's interop types, with only the members this program calls.
// A mail item holds subject, received time and body; SaveAs writes the message to the path it is given.
using System;
using System.Collections.Generic;
using System.IO;

namespace Microsoft.Office.Interop.Outlook
{
    public enum OlSaveAsType { olMSG = 3 }

    public class Application
    {
        private readonly Explorer explorer = new Explorer();

        public Explorer ActiveExplorer()
        {
            return explorer;
        }
    }

    public class Explorer
    {
        public Selection Selection { get; } = new Selection();
        public Microsoft.Office.Core.CommandBars CommandBars { get; } = new Microsoft.Office.Core.CommandBars();
    }

    /// <summary>The selected items; like Outlook's collections it counts from 1.</summary>
    public class Selection
    {
        private readonly List<object> items = new List<object>();

        public int Count { get { return items.Count; } }
        public object this[object Index] { get { return items[Convert.ToInt32(Index) - 1]; } }

        public void Add(object item)
        {
            items.Add(item);
        }
    }

    public class MailItem
    {
        public string Subject { get; set; }
        public DateTime ReceivedTime { get; set; }
        public string Body { get; set; }

        public void SaveAs(string Path, object Type)
        {
            File.WriteAllText(Path, "Subject: " + Subject + "\r\nReceived: " + ReceivedTime.ToString("u") + "\r\n\r\n" + Body);
        }
    }
}
