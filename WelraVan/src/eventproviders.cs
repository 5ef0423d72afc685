using System;
using System.Runtime.InteropServices;

namespace WelraVan
{
	// Summary:
	//     Teardown of the providers: unadvises every sink still connected and lets go of the
	//     connection point, as remove_ does for the last handler.

	sealed partial class __xnTimer_EventProvider
	{
		void Finalize()
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint != null)
				{
					foreach (__xnTimer_SinkHelper aEventSinkHelper in m_aEventSinkHelpers)
					{
						m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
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

	sealed partial class __xnDialogs_EventProvider
	{
		void Finalize()
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint != null)
				{
					foreach (__xnDialogs_SinkHelper aEventSinkHelper in m_aEventSinkHelpers)
					{
						m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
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
