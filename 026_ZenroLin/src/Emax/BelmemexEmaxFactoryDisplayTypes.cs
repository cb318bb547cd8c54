namespace ZenroLin.Emax
{
    /// <summary>
    /// Neither enum sets values, so they count up from 0 and reordering members changes any stored
    /// numbers.
    /// </summary>
    public enum BelmemexCurrentTestTypes
    {
        Spectrum,
        TimeDomain
    }

    public enum BelmemexPowerTestTypes
    {
        Phasor,
        Results,
        TimeDomain,
        VoltageAndCurrentFFT,
        VoltageAndCurrentHarmonics,
        Instantaneous,
        PowerFFT,
        PowerHarmonics
    }
}
