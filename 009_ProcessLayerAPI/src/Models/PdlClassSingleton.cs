namespace ProcessLayerAPI.Models
{
    /// <summary>
    /// The data layer the controllers share: component "pdo" of the site's registry (refObjects), made once on first use
    /// with the connection of the settings file.
    /// </summary>
    public static class PdlClassSingleton
    {
        private static readonly object _lock = new object();
        private static object _pdl;

        public static object GetPdl()
        {
            lock (_lock)
            {
                if (_pdl == null)
                    _pdl = refObjects.getComponentRef("pdo");
                return _pdl;
            }
        }
    }
}
