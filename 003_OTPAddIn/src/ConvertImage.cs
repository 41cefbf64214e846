using System.Drawing;
using System.Windows.Forms;
using stdole;

namespace OTPAddIn
{
    /// <summary>
    /// Converts an Image to the IPictureDisp that command bar buttons take, through AxHost's
    /// protected conversion.
    /// </summary>
    internal class ConvertImage : AxHost
    {
        private ConvertImage() : base(null)
        {
        }

        public static IPictureDisp Convert(Image image)
        {
            return (IPictureDisp)GetIPictureDispFromPicture(image);
        }
    }
}
