using System;
using System.Reflection;
using Microsoft.Office.Core;
using stdole;

namespace OTPAddIn
{
    public partial class Connect
    {
        /// <summary>Implements the OnStartupComplete method of the IDTExtensibility2 interface. Adds the
        /// add-in's toolbar, with its three buttons, to the host's command bars.</summary>
        /// <param term='custom'>Array of parameters that are host application specific.</param>
        /// <seealso class='IDTExtensibility2' />
        public void OnStartupComplete(ref System.Array custom)
        {
            // Word and Excel hold their command bars themselves; Outlook holds them on its active
            // explorer window.
            object barHost = applicationObject;
            if (applicationObject is Microsoft.Office.Interop.Outlook.Application)
            {
                oActiveExplorer = ((Microsoft.Office.Interop.Outlook.Application)applicationObject).ActiveExplorer();
                barHost = oActiveExplorer;
            }
            oCommandBars = (CommandBars)barHost.GetType().InvokeMember("CommandBars", BindingFlags.GetProperty, null, barHost, null);

            CommandBar toolbar = oCommandBars.Add("OTP", MsoBarPosition.msoBarTop, omissing, true);
            toolbar.Visible = true;

            oButton0 = AddButton(toolbar, "OTP", getGearImage(), getGearBlackImage());
            oButton0.Click += new _CommandBarButtonEvents_ClickEventHandler(oButton0_Click);
            oButton2 = AddButton(toolbar, "Time Card", getClockImage(), getClockBlackImage());
            oButton2.Click += new _CommandBarButtonEvents_ClickEventHandler(oButton2_Click);
            oButton3 = AddButton(toolbar, "Save Document", getDocumentImage(), getDocumentBlackImage());
            oButton3.Click += new _CommandBarButtonEvents_ClickEventHandler(oButton3_Click);
        }

        private CommandBarButton AddButton(CommandBar toolbar, string caption, IPictureDisp picture, IPictureDisp mask)
        {
            CommandBarButton button = (CommandBarButton)toolbar.Controls.Add(MsoControlType.msoControlButton, omissing, omissing, omissing, true);
            button.Caption = caption;
            button.Style = MsoButtonStyle.msoButtonIconAndCaption;
            button.Picture = picture;
            button.Mask = mask;
            return button;
        }
    }
}
