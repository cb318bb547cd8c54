namespace ProcessLayerDef
{
    /// <summary>
    /// Provides status codes that may be returned from the CCOM service API.
    /// </summary>
    public enum APIMessageCodeEnum
    {
        /// <summary>
        /// No information was returned to the request. The response array is empty.
        /// </summary>
        NoResponse = 0,

        /// <summary>
        /// The call completed response.
        /// </summary>
        Complete,

        /// <summary>
        /// The request was not completed due to an error we don't account for
        /// </summary>
        UndefinedProblems = 2,
        /// <summary>
        /// The request was not completed because the asset GUID did not exist in the service database
        /// </summary>
        AssetDoesNotExist = 5002,
        /// <summary>
        /// No test data is available.
        /// </summary>
        NoTestDataAvailable = 5005,
    }
}
