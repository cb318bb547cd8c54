using System.Drawing;

namespace CalreLin
{
    /// <summary>
    /// The tester battery's fuel gauge as last read by OnLine.UpdateBatteryStatus. The gauge is one for the tester, so
    /// every BatteryStatus object shows the last reading (the programs create their own object beside OnLine).
    /// </summary>
    public partial class BatteryStatus
    {
        private static int s_PercentRemaining;
        private static int s_Temperature;
        private static int s_TimeToEmpty;
        private static float s_Voltage;
        private static float s_Current;

        internal static void Set(int percent, int temperature, int minutesToEmpty, float volts, float amps)
        {
            s_PercentRemaining = percent;
            s_Temperature = temperature;
            s_TimeToEmpty = minutesToEmpty;
            s_Voltage = volts;
            s_Current = amps;
        }

        internal static void Clear()
        {
            Set(0, 0, 0, 0f, 0f);
        }

        /// <summary>Charge left (%).</summary>
        public int PercentRemaining { get { return s_PercentRemaining; } }

        /// <summary>Battery temperature (°F).</summary>
        public int Temperature { get { return s_Temperature; } }

        /// <summary>Minutes until empty at the present drain.</summary>
        public int TimeToEmpty { get { return s_TimeToEmpty; } }

        public float Voltage { get { return s_Voltage; } }

        public float Current { get { return s_Current; } }

        /// <summary>Green above half charge, yellow above a fifth, red below.</summary>
        public Color FuelGaugeColor
        {
            get { return s_PercentRemaining > 50 ? Color.Green : s_PercentRemaining > 20 ? Color.Yellow : Color.Red; }
        }
    }
}
