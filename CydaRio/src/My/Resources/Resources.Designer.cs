namespace CydaRio.My.Resources
{
    // Strongly typed access to CydaRio's resources (My/Resources/Resources.resx).
    internal static class Resources
    {
        private static System.Resources.ResourceManager resourceMan;

        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new System.Resources.ResourceManager("CydaRio.My.Resources.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static string Util_Szyfrowanie_Podpis_Sprawdz_Wrong
        {
            get { return ResourceManager.GetString("Util_Szyfrowanie_Podpis_Sprawdz_Wrong"); }
        }
    }
}
