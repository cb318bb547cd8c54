/*
 * Declares iso_mode, a one-byte sequential value type whose assignment helper has an empty body,
 * so assigning through it leaves the target unchanged.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace std
{
    [StructLayout(LayoutKind.Sequential, Size = 1), NativeCppClass]
    internal struct iso_mode
    {
        // Methods
        [SpecialName]
        public unsafe static void __autoclasscpp_operator_assign(iso_mode* _this, iso_mode* __that_value)
        {
        }
    }
}
