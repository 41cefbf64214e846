/*
 * Contract for a saveable document: client, project and subfolder are write-only, and filePath is
 * read-only.
 */
namespace BusinessLayer
{
	public interface IDocument
	{
		Client setClient {set;}
		Project setProject {set;}
		SubFolder setSubFolder {set;}
		string fileName {get;set;}
		string filePath {get;}
		Year setYear {get;set;}
		string docNote {get;set;}
		bool SaveToOTP();
		void setDocument();
	}
}
