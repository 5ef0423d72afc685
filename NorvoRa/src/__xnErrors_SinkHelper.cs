/*
 * Receives OnError calls from the COM source and forwards them to one managed delegate. The event
 * provider creates one instance per handler and stores the Advise cookie on it for a later
 * Unadvise.
 */
namespace NorvoRa
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// With ClassInterfaceType.None, __xnErrors is the only interface COM sees on this sink.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]    
    public sealed class __xnErrors_SinkHelper : __xnErrors
    {
        public __xnErrors_OnErrorEventHandler m_OnErrorDelegate = null;
        public int m_dwCookie = 0;

        internal __xnErrors_SinkHelper()
        {
        }

        public void OnError(
            [In] int ErrNumber, 
            [In, MarshalAs(UnmanagedType.BStr)]  string ErrDescription, 
            [In, MarshalAs(UnmanagedType.BStr)]  string ErrSource, 
            [In, MarshalAs(UnmanagedType.BStr)]  string ErrHelpFile, 
            [In]  int ErrHelpContext, 
            [In]  int LastDllError)
        {
            // The provider sets the delegate only after Advise, so this check covers a call that
            // arrives before then.
            if (m_OnErrorDelegate != null)
            {
                m_OnErrorDelegate(ErrNumber, ErrDescription, ErrSource, ErrHelpFile, 
                    ErrHelpContext, LastDllError);
            }
        }
    }
}
