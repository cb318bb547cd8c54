using System;
using CalreLin.Cmd;
using System.Runtime.InteropServices;

namespace CalreLin.Cmd
{
    /// <summary>
    /// Dispose holds no resources here; derived classes override Dispose(bool) to release their
    /// own.
    /// </summary>
    public partial class Module : IDisposable
    {

        #region IDisposable Members
        private void InitializeComponent() // Module
        {
        }
        // Summary:
        //     Releases the unmanaged resources used by the CalreLin.Cmd.Module and
        //     optionally releases the managed resources.
        //
        // Parameters:
        //   disposing:
        //     true to release both managed and unmanaged resources; false to release only
        //     unmanaged resources.
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) // Module
        {
        }
        // Summary:
        //     Releases all resources used by the CalreLin.Cmd.Module.
        public void Dispose()  // Module
        {
            // Suppressing finalization is harmless with no finalizer declared here and stops a
            // derived finalizer running after an explicit Dispose.
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion
    }

}
