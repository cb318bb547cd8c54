/*
 * Declares a lookup that supplies the Windows Forms form for a given current test type.
 */
using System.Windows.Forms;
using ZenroLin.Emax;

namespace MCEGoldGUI.Emax.Simplified.CurrentForms
{
    public interface ICurrentFormRepository
    {
        Form GetFormForTestType(BelmemexCurrentTestTypes testType);
    }
}
