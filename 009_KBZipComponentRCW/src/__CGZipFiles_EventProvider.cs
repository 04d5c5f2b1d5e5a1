/*
 * Connects a COM object's connection-point events to .NET delegates for the evtBuildStatus event.
 * The constructor keeps the wrapped object as a connection point container. The first add looks up
 * the connection point, and each add then advises a new sink helper that records its cookie and
 * delegate. Remove unadvises the first helper whose delegate matches; if it was the last one, the
 * connection point is released so a later add looks it up again. Add and remove both lock on this
 * instance.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;

namespace KB_ZipComponentRCW
{
	internal sealed partial class __CGZipFiles_EventProvider : __CGZipFiles_Event, IDisposable
	{
		private UCOMIConnectionPointContainer m_ConnectionPointContainer;
		private ArrayList m_aEventSinkHelpers;
		private UCOMIConnectionPoint m_ConnectionPoint;
		private void Init()
		{
			UCOMIConnectionPoint pcp = null;
			// Fixed event interface ID passed to FindConnectionPoint.
			Guid g = new Guid(new byte[] {169, 84, 139, 90, 162, 234, 116, 73, 180, 135, 47, 114, 93, 25, 24, 244});
			m_ConnectionPointContainer.FindConnectionPoint(ref g, out pcp);
			m_ConnectionPoint = pcp;
			m_aEventSinkHelpers = new ArrayList();
		}
		public void add_evtBuildStatus(__CGZipFiles_evtBuildStatusEventHandler evtBuildStatusDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				__CGZipFiles_SinkHelper eventSinkHelper = new __CGZipFiles_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
				eventSinkHelper.m_dwCookie = cookie;
				eventSinkHelper.m_evtBuildStatusDelegate = evtBuildStatusDelegate;
				m_aEventSinkHelpers.Add(eventSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_evtBuildStatus(__CGZipFiles_evtBuildStatusEventHandler evtBuildStatusDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				// The list is null before any add and after the last remove, so there is nothing
				// to remove.
				int iCount = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int i = 0; i < iCount; i++)
				{
					__CGZipFiles_SinkHelper eventSinkHelper = (__CGZipFiles_SinkHelper)m_aEventSinkHelpers[i];
					if(eventSinkHelper.m_evtBuildStatusDelegate != null && eventSinkHelper.m_evtBuildStatusDelegate.Equals(evtBuildStatusDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(i);
						m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
						// iCount was read before RemoveAt, so 1 means the list is now empty.
						if(iCount == 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public __CGZipFiles_EventProvider(Object rcw)
		{
			m_ConnectionPointContainer = (UCOMIConnectionPointContainer) rcw;
		}
		public void Dispose()
		{
			// Runs this object's Finalize through reflection, then keeps the GC from calling it
			// again.
			typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}
} // KB_ZipComponentRCW
