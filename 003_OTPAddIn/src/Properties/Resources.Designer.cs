namespace OTPAddIn.Properties
{
    /// <summary>
    /// A strongly-typed resource class for Resources.resx: the toolbar images.
    /// </summary>
    internal class Resources
    {
        private static System.Resources.ResourceManager resourceMan;
        private static System.Globalization.CultureInfo resourceCulture;

        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new System.Resources.ResourceManager("OTPAddIn.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static System.Globalization.CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static System.Drawing.Bitmap Gears
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Gears", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Gears_black
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Gears_black", resourceCulture); }
        }

        internal static System.Drawing.Bitmap timer
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("timer", resourceCulture); }
        }

        internal static System.Drawing.Bitmap timer_black
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("timer_black", resourceCulture); }
        }

        internal static System.Drawing.Bitmap clock
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("clock", resourceCulture); }
        }

        internal static System.Drawing.Bitmap clock_black
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("clock_black", resourceCulture); }
        }

        internal static System.Drawing.Bitmap docs
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("docs", resourceCulture); }
        }

        internal static System.Drawing.Bitmap docs_black
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("docs_black", resourceCulture); }
        }
    }
}
