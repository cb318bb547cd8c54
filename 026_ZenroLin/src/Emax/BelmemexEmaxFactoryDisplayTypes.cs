/*
 * Test-type codes for the current and power displays. Each upper-case name is an alias that holds
 * its mixed-case member's value, so the two compare equal. Members without explicit values count
 * up from zero.
 */
namespace ZenroLin.Emax
{
    public enum BelmemexCurrentTestTypes
    {
        Spectrum,
        TimeDomain,
        // Names the simplified GUI uses.
        SPECTRUM = Spectrum,
        TIME_DOMAIN = TimeDomain,
    }

    public enum BelmemexPowerTestTypes
    {
        /// <summary>
        /// Phasor is 0 and PowerHarmonics is 7, so POWER_HARMONICS is also 7.
        /// </summary>
        Phasor,
        Results,
        TimeDomain,
        VoltageAndCurrentFFT,
        VoltageAndCurrentHarmonics,
        Instantaneous,
        PowerFFT,
        PowerHarmonics,
        // Names the simplified GUI uses.
        PHASOR_POWER = Phasor,
        POWER_RESULTS = Results,
        TIME_DOMAIN = TimeDomain,
        VOLTAGE_CURRENT_FFT = VoltageAndCurrentFFT,
        VOLTAGE_CURRENT_HARMONICS = VoltageAndCurrentHarmonics,
        INSTANT_POWER = Instantaneous,
        POWER_FFT = PowerFFT,
        POWER_HARMONICS = PowerHarmonics,
    }
}
