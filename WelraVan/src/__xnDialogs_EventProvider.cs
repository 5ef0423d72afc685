using System;
using System.Runtime.InteropServices;
using System.Collections;
namespace WelraVan
{
	
	// Summary:
	//     Sink helper for connection point.
	
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class __xnDialogs_SinkHelper : __xnDialogs
	{
		
		// Summary:
		//     Holds the cookie for connection.
		public int  m_dwCookie;
		public __xnDialogs_WMCommandEventHandler  m_WMCommandDelegate;
		public __xnDialogs_InitDialogEventHandler  m_InitDialogDelegate;
		public __xnDialogs_FileChangeEventHandler  m_FileChangeDelegate;
		public __xnDialogs_FolderChangeEventHandler  m_FolderChangeDelegate;
		public __xnDialogs_DialogOKEventHandler  m_DialogOKDelegate;
		public __xnDialogs_TypeChangeEventHandler  m_TypeChangeDelegate;
		public __xnDialogs_DialogCloseEventHandler  m_DialogCloseDelegate;

		
	
		public void WMCommand(int hDlg, ref  int wParam, ref  int lParam)
		{
			if(m_WMCommandDelegate != null)
			{
				m_WMCommandDelegate(hDlg, ref wParam, ref lParam);
				return;
			}
		}
		
		public void InitDialog(int hDlg)
		{
			if(m_InitDialogDelegate != null)
			{
				m_InitDialogDelegate(hDlg);
				return;
			}
		}
		
		public void FileChange(int hDlg)
		{
			if(m_FileChangeDelegate != null)
			{
				m_FileChangeDelegate(hDlg);
				return;
			}
		}
		
		public void FolderChange(int hDlg)
		{
			if(m_FolderChangeDelegate != null)
			{
				m_FolderChangeDelegate(hDlg);
				return;
			}
		}
		
		public void DialogOK(ref  bool bCancel)
		{
			if(m_DialogOKDelegate != null)
			{
				m_DialogOKDelegate(ref bCancel);
				return;
			}
		}
		
		public void TypeChange(int hDlg)
		{
			if(m_TypeChangeDelegate != null)
			{
				m_TypeChangeDelegate(hDlg);
				return;
			}
		}
		
		public void DialogClose()
		{
			if(m_DialogCloseDelegate != null)
			{
				m_DialogCloseDelegate();
				return;
			}
		}


		// Summary:
		//     Default constructor.
		internal __xnDialogs_SinkHelper()
		{
			m_dwCookie      = 0;
			
			m_WMCommandDelegate      = null;
			m_InitDialogDelegate      = null;
			m_FileChangeDelegate      = null;
			m_FolderChangeDelegate      = null;
			m_DialogOKDelegate      = null;
			m_TypeChangeDelegate      = null;
			m_DialogCloseDelegate      = null;
		}
	}
	
	// Summary:
	//     Event Provider Class.
	sealed partial class __xnDialogs_EventProvider : __xnDialogs_Event, IDisposable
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
			System.Guid _uuid = typeof(__xnDialogs).GUID;
			m_ConnectionPointContainer.FindConnectionPoint(ref _uuid,out m_ConnectionPoint);
		
			m_aEventSinkHelpers = new ArrayList();
		}

		public void add_WMCommand(__xnDialogs_WMCommandEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
		
				__xnDialogs_SinkHelper aEventSinkHelper = new __xnDialogs_SinkHelper();
				int pdwCookie=0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out pdwCookie);
				aEventSinkHelper.m_dwCookie = pdwCookie;
				aEventSinkHelper.m_WMCommandDelegate = handler;

				m_aEventSinkHelpers.Add(aEventSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		
		public void remove_WMCommand(__xnDialogs_WMCommandEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int count = m_aEventSinkHelpers.Count;
					for (int index=0; index < count; index++)
					{
				
						__xnDialogs_SinkHelper aEventSinkHelper = (__xnDialogs_SinkHelper)m_aEventSinkHelpers[index];
						if (aEventSinkHelper.m_WMCommandDelegate != null)
						{
							if (aEventSinkHelper.m_WMCommandDelegate.Equals(handler))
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
		
		public void add_InitDialog(__xnDialogs_InitDialogEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
		
				__xnDialogs_SinkHelper aEventSinkHelper = new __xnDialogs_SinkHelper();
				int pdwCookie=0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out pdwCookie);
				aEventSinkHelper.m_dwCookie = pdwCookie;
				aEventSinkHelper.m_InitDialogDelegate = handler;

				m_aEventSinkHelpers.Add(aEventSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		
		public void remove_InitDialog(__xnDialogs_InitDialogEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int count = m_aEventSinkHelpers.Count;
					for (int index=0; index < count; index++)
					{
				
						__xnDialogs_SinkHelper aEventSinkHelper = (__xnDialogs_SinkHelper)m_aEventSinkHelpers[index];
						if (aEventSinkHelper.m_InitDialogDelegate != null)
						{
							if (aEventSinkHelper.m_InitDialogDelegate.Equals(handler))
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
		
		public void add_FileChange(__xnDialogs_FileChangeEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
		
				__xnDialogs_SinkHelper aEventSinkHelper = new __xnDialogs_SinkHelper();
				int pdwCookie=0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out pdwCookie);
				aEventSinkHelper.m_dwCookie = pdwCookie;
				aEventSinkHelper.m_FileChangeDelegate = handler;

				m_aEventSinkHelpers.Add(aEventSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		
		public void remove_FileChange(__xnDialogs_FileChangeEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int count = m_aEventSinkHelpers.Count;
					for (int index=0; index < count; index++)
					{
				
						__xnDialogs_SinkHelper aEventSinkHelper = (__xnDialogs_SinkHelper)m_aEventSinkHelpers[index];
						if (aEventSinkHelper.m_FileChangeDelegate != null)
						{
							if (aEventSinkHelper.m_FileChangeDelegate.Equals(handler))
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
		
		public void add_FolderChange(__xnDialogs_FolderChangeEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
		
				__xnDialogs_SinkHelper aEventSinkHelper = new __xnDialogs_SinkHelper();
				int pdwCookie=0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out pdwCookie);
				aEventSinkHelper.m_dwCookie = pdwCookie;
				aEventSinkHelper.m_FolderChangeDelegate = handler;

				m_aEventSinkHelpers.Add(aEventSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		
		public void remove_FolderChange(__xnDialogs_FolderChangeEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int count = m_aEventSinkHelpers.Count;
					for (int index=0; index < count; index++)
					{
				
						__xnDialogs_SinkHelper aEventSinkHelper = (__xnDialogs_SinkHelper)m_aEventSinkHelpers[index];
						if (aEventSinkHelper.m_FolderChangeDelegate != null)
						{
							if (aEventSinkHelper.m_FolderChangeDelegate.Equals(handler))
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
		
		public void add_DialogOK(__xnDialogs_DialogOKEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
		
				__xnDialogs_SinkHelper aEventSinkHelper = new __xnDialogs_SinkHelper();
				int pdwCookie=0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out pdwCookie);
				aEventSinkHelper.m_dwCookie = pdwCookie;
				aEventSinkHelper.m_DialogOKDelegate = handler;

				m_aEventSinkHelpers.Add(aEventSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		
		public void remove_DialogOK(__xnDialogs_DialogOKEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int count = m_aEventSinkHelpers.Count;
					for (int index=0; index < count; index++)
					{
				
						__xnDialogs_SinkHelper aEventSinkHelper = (__xnDialogs_SinkHelper)m_aEventSinkHelpers[index];
						if (aEventSinkHelper.m_DialogOKDelegate != null)
						{
							if (aEventSinkHelper.m_DialogOKDelegate.Equals(handler))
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
		
		public void add_TypeChange(__xnDialogs_TypeChangeEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
		
				__xnDialogs_SinkHelper aEventSinkHelper = new __xnDialogs_SinkHelper();
				int pdwCookie=0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out pdwCookie);
				aEventSinkHelper.m_dwCookie = pdwCookie;
				aEventSinkHelper.m_TypeChangeDelegate = handler;

				m_aEventSinkHelpers.Add(aEventSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		
		public void remove_TypeChange(__xnDialogs_TypeChangeEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int count = m_aEventSinkHelpers.Count;
					for (int index=0; index < count; index++)
					{
				
						__xnDialogs_SinkHelper aEventSinkHelper = (__xnDialogs_SinkHelper)m_aEventSinkHelpers[index];
						if (aEventSinkHelper.m_TypeChangeDelegate != null)
						{
							if (aEventSinkHelper.m_TypeChangeDelegate.Equals(handler))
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
		
		public void add_DialogClose(__xnDialogs_DialogCloseEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
		
				__xnDialogs_SinkHelper aEventSinkHelper = new __xnDialogs_SinkHelper();
				int pdwCookie=0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out pdwCookie);
				aEventSinkHelper.m_dwCookie = pdwCookie;
				aEventSinkHelper.m_DialogCloseDelegate = handler;

				m_aEventSinkHelpers.Add(aEventSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		
		public void remove_DialogClose(__xnDialogs_DialogCloseEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int count = m_aEventSinkHelpers.Count;
					for (int index=0; index < count; index++)
					{
				
						__xnDialogs_SinkHelper aEventSinkHelper = (__xnDialogs_SinkHelper)m_aEventSinkHelpers[index];
						if (aEventSinkHelper.m_DialogCloseDelegate != null)
						{
							if (aEventSinkHelper.m_DialogCloseDelegate.Equals(handler))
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
		public __xnDialogs_EventProvider(object obj)
		{
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)obj;
		}


		public void Dispose() {
			Finalize();
			GC.SuppressFinalize(this);
		}
	}
}
