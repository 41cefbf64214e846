// Stand-in for Office: Word's interop types, with only the members this program calls.
// A document holds a name and content; SaveAs writes that content to the path it is given.
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Word
{
    /// <summary>
    /// Word itself. The installed Word's version is the setting OTP_WORD_VERSION; when it is unset
    /// no Word is installed and creating the application fails as an unregistered COM class does.
    /// </summary>
    [ProgId("Word.Application")]
    public class Application
    {
        public Application()
        {
            Version = Environment.GetEnvironmentVariable("OTP_WORD_VERSION");
            if (string.IsNullOrEmpty(Version))
                throw new COMException("Class not registered", unchecked((int)0x80040154));
        }

        public string Version { get; private set; }
        public Document ActiveDocument { get; set; }
        public Microsoft.Office.Core.CommandBars CommandBars { get; } = new Microsoft.Office.Core.CommandBars();

        /// <summary>Closes Word; the stand-in runs in the caller's process, so there is nothing to end.</summary>
        public void Quit()
        {
        }
    }

    public class Document
    {
        public string Name { get; set; }
        public string Content { get; set; }

        public void SaveAs(ref object FileName, ref object FileFormat, ref object LockComments, ref object Password,
            ref object AddToRecentFiles, ref object WritePassword, ref object ReadOnlyRecommended, ref object EmbedTrueTypeFonts,
            ref object SaveNativePictureFormat, ref object SaveFormsData, ref object SaveAsAOCELetter, ref object Encoding,
            ref object InsertLineBreaks, ref object AllowSubstitutions, ref object LineEnding, ref object AddBiDiMarks)
        {
            File.WriteAllText((string)FileName, Content);
        }
    }
}
