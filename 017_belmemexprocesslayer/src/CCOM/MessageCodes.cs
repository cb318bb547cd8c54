namespace belmemex.processlayer.CCOM
{
    // Evidently this does not cause build failures.
    internal enum messageCodes
    {
        success =  1,
        undefinedProblems = 2,
        /// <summary>
        /// Two names share the value 2, so converting 2 back to a name may yield either.
        /// </summary>
        dataSourceNotAvailable = 2,
        dataLimitExceeded = 3,
        skippedData = 1016
    }
}
