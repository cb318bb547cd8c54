namespace ProcessLayerDef
{
    /// <summary>
    /// Provides status code that may be returned from the CCOM service API. We currently are going to limit this to be a true/false whether or not the data was sent
    /// </summary>
    public enum APISuccessCodeEnum
    {
        /// <summary>
        /// the call failed
        /// </summary>
        Fail = 0,
        /// <summary>
        /// the call was successful
        /// </summary>
        Success = 1
    }
}
