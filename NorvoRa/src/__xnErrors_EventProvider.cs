/*
 * Attaches and detaches managed OnError handlers on a COM object through its connection point. The
 * container arrives through the constructor, and the first add looks up the __xnErrors connection
 * point lazily. Each add then creates a sink helper, advises it, and keeps it in a list together
 * with its cookie. Removing a handler unadvises the matching helper. When that helper was the only
 * one, the connection point is released, so the next add starts over. Both paths lock on the
 * instance, so adds and removes run one at a time.
 */
namespace NorvoRa
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;

    internal sealed partial class __xnErrors_EventProvider:
        __xnErrors_Event, IDisposable
    {
        private IConnectionPointContainer m_ConnectionPointContainer; 
        /// <summary>
        /// Holds one sink helper per added handler, in the order they were added. It is null until
        /// Init runs, and null again after the last helper is removed.
        /// </summary>
        private ArrayList m_aEventSinkHelpers; 
        private IConnectionPoint m_ConnectionPoint;

        void Init()
        {
            Guid guid = typeof(__xnErrors).GUID;
            // Asks the container for the point that fires __xnErrors events, identified by that
            // interface's GUID.
            m_ConnectionPointContainer.FindConnectionPoint(ref guid, out m_ConnectionPoint);
            m_aEventSinkHelpers = new ArrayList();
        }
        
        public void add_OnError(__xnErrors_OnErrorEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // The connection point is null both before the first add and after the last
                // remove, so Init runs again in either case.
                if (m_ConnectionPoint == null)
                { 
                    this.Init(); 
                }
                __xnErrors_SinkHelper helper = new __xnErrors_SinkHelper();
                int cookie = 0;
                 
                // Advise hands the helper to the COM source and returns the cookie that Unadvise
                // needs later. The delegate is stored only afterwards, so an event arriving in
                // between finds it null and is ignored.
                this.m_ConnectionPoint.Advise(helper, out cookie); 
                helper.m_dwCookie = cookie;
                helper.m_OnErrorDelegate = handler;
                 m_aEventSinkHelpers.Add(helper); 
           }
            finally 
            { 
                System.Threading.Monitor.Exit(this); 
            }
        }

       public void remove_OnError(__xnErrors_OnErrorEventHandler handler)
        {
           System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                     if (index < count)
                    {
                        do
                        {
                            __xnErrors_SinkHelper helper = (__xnErrors_SinkHelper) this.m_aEventSinkHelpers[index];
                             // Only the first helper whose delegate equals the handler is removed,
                             // so a handler added twice needs two removes.
                             if ((helper.m_OnErrorDelegate != null) && helper.m_OnErrorDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                 // count was read before RemoveAt, so a count of 1 means the list
                                 // is now empty. With two handlers, for example, the first remove
                                 // sees 2 and keeps the point; the second sees 1 and releases it.
                                 if (count > 1)
                                { 
                                    break;
                                }
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                 break;
                            }
                            index++;
                        }
                        while (index < count);
                    }
                }
            }
            finally 
            { 
                System.Threading.Monitor.Exit(this); 
            }
        }

        public __xnErrors_EventProvider(object pContainer) 
        {
            this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) pContainer;
        }
        public void Dispose()
        {
            this.Finalize();
            System.GC.SuppressFinalize(this);
        }
    }

}
