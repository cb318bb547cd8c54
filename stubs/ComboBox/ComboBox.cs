// Stand-in for the DC combo switch box (ComboBox.dll, CalreLin.ComboBox), a device that switches the
// MCE tester's leads between a DC motor's armature and its field. 039's ComboTestController loads it
// from the program folder and calls ArmatureOn / ArmatureOff; this stand-in keeps the switch position
// and reports each switch as done.
namespace CalreLin
{
    public class ComboBox
    {
        /// <summary>True while the leads are switched to the armature; False on the field (the position after start-up).</summary>
        public bool IsArmature { get; private set; }

        /// <summary>Switches the leads to the armature; True when the switch is in that position.</summary>
        public bool ArmatureOn()
        {
            IsArmature = true;
            return IsArmature;
        }

        /// <summary>Switches the leads to the field; True when the switch is in that position.</summary>
        public bool ArmatureOff()
        {
            IsArmature = false;
            return !IsArmature;
        }
    }
}
