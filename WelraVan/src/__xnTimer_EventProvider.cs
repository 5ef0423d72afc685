using System;
using System.Runtime.InteropServices;
using System.Collections;
namespace WelraVan
{

    // Summary:
    //     Sink helper for connection point.

	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
    public sealed class __xnTimer_SinkHelper : __xnTimer
    {
    
        // Summary:
        //     Holds the cookie for connection.
        public int  m_dwCookie;
        public __xnTimer_OnTimerEventHandler  m_OnTimerDelegate;
        
    
        public void OnTimer()
        {
            if(m_OnTimerDelegate != null)
            {
				m_OnTimerDelegate();
                return;
            }
        }


        // Summary:
        //     Default constructor.
        internal __xnTimer_SinkHelper()
        {
            m_dwCookie      = 0;
            
            m_OnTimerDelegate      = null;
        }
    }
    
    // Summary:
    //     Event Provider Class.
    sealed partial class __xnTimer_EventProvider : __xnTimer_Event, IDisposable
    {
    
        // Summary:
        //     Container for connection.
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
            
        // Summary:
        //     Collection of active sink helpers.
        private ArrayList  m_aEventSinkHelpers;
            
        // Summary:
        //     Connection point.
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;



        private void Init()
        {
			System.Guid _uuid = typeof(__xnTimer).GUID;
			m_ConnectionPointContainer.FindConnectionPoint(ref _uuid,out m_ConnectionPoint);

            m_aEventSinkHelpers = new ArrayList();
        }

        public void add_OnTimer(__xnTimer_OnTimerEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __xnTimer_SinkHelper aEventSinkHelper = new __xnTimer_SinkHelper();
                int pdwCookie=0;
                m_ConnectionPoint.Advise(aEventSinkHelper, out pdwCookie);
                aEventSinkHelper.m_dwCookie = pdwCookie;
                aEventSinkHelper.m_OnTimerDelegate = handler;

                m_aEventSinkHelpers.Add(aEventSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        public void remove_OnTimer(__xnTimer_OnTimerEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index=0; index < count; index++)
                    {
                
                        __xnTimer_SinkHelper aEventSinkHelper = (__xnTimer_SinkHelper)m_aEventSinkHelpers[index];
                        if (aEventSinkHelper.m_OnTimerDelegate != null)
                        {
                            if (aEventSinkHelper.m_OnTimerDelegate.Equals(handler))
                            {
                                m_aEventSinkHelpers.RemoveAt(index);
                                m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
	                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        // Summary:
        //     Default constructor.
        public __xnTimer_EventProvider(object obj)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)obj;
        }


		public void Dispose() {
			Finalize();
			GC.SuppressFinalize(this);
		}
		
    }
}
