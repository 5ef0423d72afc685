namespace NorvoRa
{
    using System;
    using System.Runtime.InteropServices;

    internal sealed partial class __xnErrors_EventProvider
    {
        // Teardown: unadvises every sink still connected and lets go of the connection point,
        // as remove_OnError does for the last handler.
        void Finalize()
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint != null)
                {
                    foreach (__xnErrors_SinkHelper helper in m_aEventSinkHelpers)
                    {
                        m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    }
                    m_aEventSinkHelpers = null;
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                m_ConnectionPoint = null;
                System.Threading.Monitor.Exit(this);
            }
        }
    }
}
