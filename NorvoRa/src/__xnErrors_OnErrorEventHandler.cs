/*
 * Managed handler type for OnError. Its parameters match the event method one for one, so the sink
 * forwards them unchanged.
 */
namespace NorvoRa
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __xnErrors_OnErrorEventHandler([In] int ErrNumber, [In, MarshalAs(UnmanagedType.BStr)] string ErrDescription, [In, MarshalAs(UnmanagedType.BStr)] string ErrSource, [In, MarshalAs(UnmanagedType.BStr)] string ErrHelpFile, [In] int ErrHelpContext, [In] int LastDllError);
}
