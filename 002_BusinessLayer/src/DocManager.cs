using System;
using Microsoft.Office.Interop.Excel;
using Microsoft.Office.Interop.Word;
using Microsoft.Office.Interop.Outlook;

namespace BusinessLayer
{
	///Collection class for document objects
	public class DocManager : System.Collections.CollectionBase
	{
		private Microsoft.Office.Interop.Excel.Application eo;
		private Microsoft.Office.Interop.Word.Application wo;
		private	Microsoft.Office.Interop.Outlook.Application oo;

		/// <summary>
		/// Accepts an Outlook, Excel or Word application object; any other object leaves the
		/// collection empty.
		/// </summary>
		public DocManager (object DocObject)
		{
			if (DocObject
				is Microsoft.Office.Interop.Outlook.Application)
			{
				// Any Outlook failure, such as no active explorer window, shows the prompt below.
				// An empty selection adds nothing and shows no prompt.
				try
				{
					oo = (Microsoft.Office.Interop.Outlook.Application) DocObject;
					Microsoft.Office.Interop.Outlook.Selection olSelections = oo.ActiveExplorer().Selection;

					//COUNTS HOW MANY THINGS ARE SELECTED. if it's an email it adds it to the manager.
					if(olSelections.Count > 0)
					{
						// Outlook collections are 1-based, and only the first selected item is
						// taken even when several are selected.
						object item = olSelections[1];

						// Selected items that are not mail items are skipped without any message.
						if (item
							is Microsoft.Office.Interop.Outlook.MailItem)
						{
							Microsoft.Office.Interop.Outlook.MailItem emailitem = (item as Microsoft.Office.Interop.Outlook.MailItem);
							//GATHERS THE SUBJECT LINE, APPENDS THE SPACE, THEN THE DATE RECEIVED APPEAR INTO THE DOC TITLE
							string titlestring = emailitem.Subject+ " " + emailitem.ReceivedTime.ToString("yy.d.M.H.mm") + ".msg";
						
							//THE EMAIL AND TITLE ARE ADDED TO THE COLLECTION
							this.AddOutlookDoc(emailitem,titlestring);
			}}}
				/////Creates a messagebox if failing
				catch
				{System.Windows.Forms.MessageBox.Show("Please select an email prior to clicking on the save document button.", "Email not selected",System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);}
			}		
		/////if the item isn't outlook , it looks if it's excel
			else if (DocObject is Microsoft.Office.Interop.Excel.Application)
		{
			//DEFINE NEW APPLICATION
			eo = (Microsoft.Office.Interop.Excel.Application) DocObject;


			//ADD TO COLLECTION
			this.AddExcelDoc(eo,eo.ActiveWorkbook.Name);
			
			/// THIS IS IF IT ISN'T EXCEL, IT LOOKS IF IT'S WORD.
		}else if (DocObject is Microsoft.Office.Interop.Word.Application)
		{
			//SELECT THE NEW APPLICATION
			wo = (Microsoft.Office.Interop.Word.Application) DocObject;


			//ADD TO COLLECTION
			this.AddWordDoc(wo,wo.ActiveDocument.Name);
		}
		}

		// Default Collection methods
		public bool Contains(IDocument item)
		{
			return List.Contains(item);
		}
		public int IndexOf(IDocument item)
		{
			return List.IndexOf(item);
		}

		public void CopyTo(IDocument[] array, int index)
		{
			List.CopyTo(array, index);
		}
		public IDocument this[int index]
		{
			get
			{
				return ((IDocument) List[index]);
			}
			set
			{
				List[index] = value;
			}
		}

		//////Adding new excel objects
		public int AddExcelDoc(Microsoft.Office.Interop.Excel.Application ExcelApp, string fileName)
		{
			// No try/catch here, so a null ActiveWorkbook throws out of the constructor to the
			// caller.
			ExcelDocument ExcDoc = new ExcelDocument(ExcelApp, fileName);
			return(List.Add(ExcDoc));
		}

		//////Adding new outlook emails
		public int AddOutlookDoc(Microsoft.Office.Interop.Outlook.MailItem OutlookMail, string fileName)
		{
			OutlookDocument OutDoc = new OutlookDocument(OutlookMail, fileName);
			return(List.Add(OutDoc));
		}
		//////Adding new word documents
		public int AddWordDoc(Microsoft.Office.Interop.Word.Application WordApp, string fileName)
		{
			WordDocument WordDoc = new WordDocument(WordApp, fileName);
			return(List.Add(WordDoc));
		}
		//Removes an item from the list
		public void Remove(IDocument item)
		{
			List.Remove(item);
		}		
		/////used to remove all the documents stroed in the collection.
		public void RemoveAll()
		{
			//LOOPS THROUGH THE DOCUMENT MANAGER UNTIL THERE'S 0 ITEMS INSIDE
			for (int i=List.Count - 1;i >= 0;i--)
			{
				List.RemoveAt(i);
			}
		}
	}
	}
