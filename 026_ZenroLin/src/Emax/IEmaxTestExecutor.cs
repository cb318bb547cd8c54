/*
 * Contracts for running a test and handing back its results. An executor's RunTest returns an
 * ActiveTestData, which a parent display receives through TestFinished. The display enum numbers
 * its kinds from zero, and its lower-case aliases share those values.
 */
using ZenroLin.belmemex.emax;

namespace ZenroLin.Emax
{
    public interface IEmaxTestExecutor
    {
        ZenroLin.belmemex.emax.ActiveTestData RunTest();
    }

    public interface IParentDisplay
    {
        void TestFinished(ZenroLin.belmemex.emax.ActiveTestData testResults);
    }
    public enum EmaxDisplayInterfaces
    {
        DemodSpectrum,
        DemodTimeDomain,
        /// <summary>
        /// RotorEvaluaton is 2, and its alias rotorEvalTD has the same value.
        /// </summary>
        RotorEvaluaton,
        RotorEvaluationSpectrum,
        InRush,
        Eccentricity,
        DCPower,
        DCCurrentAnalysisSpectrum,
        DCCurrentAnalysisTimeDomain,
        DCInRush,
        /// <summary>
        /// PowerPhasor, value 10, has no lower-case alias.
        /// </summary>
        PowerPhasor,
        // Names the Emax component's display switch uses.
        demodSpec = DemodSpectrum,
        demodTd = DemodTimeDomain,
        rotorEvalTD = RotorEvaluaton,
        rotorEvalSpec = RotorEvaluationSpectrum,
        inRush2Dx = InRush,
        eccenSpectrum = Eccentricity,
        dcpowerTD = DCPower,
        dccurrentspec = DCCurrentAnalysisSpectrum,
        dccurrentTD = DCCurrentAnalysisTimeDomain,
    }
}
