/*
 * Public Dispose runs the virtual overload, empty here, and suppresses finalization.
 */
using System;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    public partial class PhoenixDevice : IDisposable
    {
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(Boolean disposing) { }
    }
}
