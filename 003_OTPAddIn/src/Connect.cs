using System;
using Extensibility;
using System.Runtime.InteropServices;
using Microsoft.Office.Interop.Word;
using Microsoft.Office;
using sc = System.Collections;
using MAB = BusinessLayer;
using System.Windows.Forms;
using System.Reflection;
using Microsoft.Office.Core;
using System.Drawing;
using stdole;

namespace OTPAddIn
{
    /// <summary>The object for implementing an Add-in.</summary>
    /// <seealso class='IDTExtensibility2' />

    [GuidAttribute("9DC054CD-644C-4C46-9A4D-9D7630829DA7"), ProgId("OTPAddIn.Connect")]
    public partial class Connect : Object, Extensibility.IDTExtensibility2
    {
        private object applicationObject;
        frmSplashScreen splash;
        frmTimeCard tc;
        frmDoc doc;
        private CommandBars oCommandBars;
        private Object oActiveExplorer;
        private CommandBarButton oButton0;
        private CommandBarButton oButton2;
        private CommandBarButton oButton3;
        /// <summary>
        /// Missing.Value stands in for optional COM arguments that are left out when calling host
        /// methods.
        /// </summary>
        private Object omissing = System.Reflection.Missing.Value;

        public Connect()
        {
        }

        public void OnConnection(object application, ext_ConnectMode connectMode, object addInInst, ref System.Array custom)
        {
            // The host object is kept untyped; every later use of it goes through this field,
            // including the document screen.
            applicationObject = application;

            if (connectMode != ext_ConnectMode.ext_cm_Startup)
            {
                // When the add-in is loaded after host startup (for example from the add-ins
                // dialog), the host never raises OnStartupComplete, so it is called here to run
                // the same setup. At normal startup the host calls it itself, and calling it here
                // too would run setup twice.
                OnStartupComplete(ref custom);
            }
        }

        public void OnDisconnection(Extensibility.ext_DisconnectMode disconnectMode, ref System.Array custom)
        {
            if (applicationObject != null)
            {
                // Releases this add-in's reference to the host COM object so the host can close.
                // After this, applicationObject must not be used; it is not set to null, so a
                // later call here would release it again.
                Marshal.ReleaseComObject(applicationObject);
            }
        }

        /// <summary>Implements the OnAddInsUpdate method of the IDTExtensibility2 interface. Receives notification that the collection of Add-ins has changed.</summary>
        /// <param term='custom'>Array of parameters that are host application specific.</param>
        /// <seealso class='IDTExtensibility2' />		
        public void OnAddInsUpdate(ref System.Array custom)
        {
        }


        /// <summary>Implements the OnBeginShutdown method of the IDTExtensibility2 interface. Receives notification that the host application is being unloaded.</summary>
        /// <param term='custom'>Array of parameters that are host application specific.</param>
        /// <seealso class='IDTExtensibility2' />
        public void OnBeginShutdown(ref System.Array custom)
        {
        }

        private void oButton0_Click(CommandBarButton Ctrl, ref bool Cancel)
        {
            splash = new frmSplashScreen();
            splash.StartPosition = FormStartPosition.CenterParent; // Just doing this to sit on top of calling screen
            // ShowDialog blocks the host's button handler until the form closes. A new form is
            // made on every click, so no state carries over from an earlier opening.
            splash.ShowDialog();
        }

        /// <summary>
        /// This handler does nothing. No oButton1 field is declared, so nothing here is bound to
        /// it.
        /// </summary>
        private void oButton1_Click(CommandBarButton Ctrl, ref bool Cancel)
        {
        }

        private void oButton2_Click(CommandBarButton Ctrl, ref bool Cancel)
        {
            // A new time card form is made on every click; the field holds only the most recent
            // one.
            tc = new frmTimeCard();
            tc.StartPosition = FormStartPosition.CenterParent; // Just doing this to sit on top of calling screen
            tc.ShowDialog();
        }

        private void oButton3_Click(CommandBarButton Ctrl, ref bool Cancel)
        {
            // The document screen gets the host object. It is the same reference that
            // OnDisconnection releases, so the form must not outlive the add-in's connection.
            doc = new frmDoc(applicationObject);
            doc.StartPosition = FormStartPosition.CenterParent; // Just doing this to sit on top of calling screen
            doc.ShowDialog();
        }

        /// <summary>
        /// converts Image to IPictureDisp
        /// </summary>
        /// <returns>IPictureDisp</returns>
        private IPictureDisp getGearImage()
        {
            IPictureDisp picture = null;
            try
            {   
                //Creating ImageList object to load up our image
                ImageList list = new ImageList();
                // add your Image to the Images property of the Imagelist from your Resources
                list.Images.Add(Properties.Resources.Gears);

                // Convert to IpictureDisp
                picture = ConvertImage.Convert(list.Images[0]);
            }
            catch (Exception exc)
            {
                // The error is shown to the user rather than rethrown, so one missing icon does
                // not stop the add-in from loading.
                MessageBox.Show(exc.Message);
            }
            return picture;
        }

        /// <summary>
        /// This is the black variant of the gears icon, built the same way as getGearImage.
        /// </summary>
        private IPictureDisp getGearBlackImage()
        {
            IPictureDisp picture = null;
            try
            {
                //Creating ImageList object to load up our image
                ImageList list = new ImageList();
                // add your Image to the Images property of the Imagelist from your Resources
                list.Images.Add(Properties.Resources.Gears_black);

                // Convert to IpictureDisp
                picture = ConvertImage.Convert(list.Images[0]);
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
            return picture;
        }

        /// <summary>
        /// Timer icon, built the same way as getGearImage; null on failure.
        /// </summary>
        private IPictureDisp getTimerImage()
        {
            IPictureDisp picture = null;
            try
            {
                //Creating ImageList object to load up our image
                ImageList list = new ImageList();
                // add your Image to the Images property of the Imagelist from your Resources
                list.Images.Add(Properties.Resources.timer);

                // Convert to IpictureDisp
                picture = ConvertImage.Convert(list.Images[0]);
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
            return picture;
        }

        /// <summary>
        /// Black timer icon, built the same way as getGearImage; null on failure.
        /// </summary>
        private IPictureDisp getTimerBlackImage()
        {
            IPictureDisp picture = null;
            try
            {
                //Creating ImageList object to load up our image
                ImageList list = new ImageList();
                // add your Image to the Images property of the Imagelist from your Resources
                list.Images.Add(Properties.Resources.timer_black);

                // Convert to IpictureDisp
                picture = ConvertImage.Convert(list.Images[0]);
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
            return picture;
        }

        /// <summary>
        /// Clock icon, built the same way as getGearImage; null on failure.
        /// </summary>
        private IPictureDisp getClockImage()
        {
            IPictureDisp picture = null;
            try
            {
                //Creating ImageList object to load up our image
                ImageList list = new ImageList();
                // add your Image to the Images property of the Imagelist from your Resources
                list.Images.Add(Properties.Resources.clock);

                // Convert to IpictureDisp
                picture = ConvertImage.Convert(list.Images[0]);
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
            return picture;
        }

        /// <summary>
        /// Black clock icon, built the same way as getGearImage; null on failure.
        /// </summary>
        private IPictureDisp getClockBlackImage()
        {
            IPictureDisp picture = null;
            try
            {
                //Creating ImageList object to load up our image
                ImageList list = new ImageList();
                // add your Image to the Images property of the Imagelist from your Resources
                list.Images.Add(Properties.Resources.clock_black);

                // Convert to IpictureDisp
                picture = ConvertImage.Convert(list.Images[0]);
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
            return picture;
        }

        /// <summary>
        /// Document icon, built the same way as getGearImage; null on failure.
        /// </summary>
        private IPictureDisp getDocumentImage()
        {
            IPictureDisp picture = null;
            try
            {
                //Creating ImageList object to load up our image
                ImageList list = new ImageList();
                // add your Image to the Images property of the Imagelist from your Resources
                list.Images.Add(Properties.Resources.docs);

                // Convert to IpictureDisp
                picture = ConvertImage.Convert(list.Images[0]);
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
            return picture;
        }

        /// <summary>
        /// Black document icon, built the same way as getGearImage; null on failure.
        /// </summary>
        private IPictureDisp getDocumentBlackImage()
        {
            IPictureDisp picture = null;
            try
            {
                //Creating ImageList object to load up our image
                ImageList list = new ImageList();
                // add your Image to the Images property of the Imagelist from your Resources
                list.Images.Add(Properties.Resources.docs_black);

                // Convert to IpictureDisp
                picture = ConvertImage.Convert(list.Images[0]);
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
            return picture;
        }
    }
}
