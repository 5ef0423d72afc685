namespace NorvoRa
{
    using System.Runtime.InteropServices;

    [ComEventInterface(typeof(__xnErrors), typeof(__xnErrors_EventProvider)), ComVisible(false)]
    public interface __xnErrors_Event
    {
        void add_OnError(__xnErrors_OnErrorEventHandler handler);
        void remove_OnError(__xnErrors_OnErrorEventHandler handler);
    }
}
