/*
 * Bridges the Click event of a COM checkbox control to .NET delegates. On first use, subscribing
 * finds the control's event connection point; it then creates one sink helper per handler, advises
 * it and keeps it in a shared list. Unsubscribing unadvises the first matching sink, and when that
 * was the last one it releases the connection point so that a later subscription starts over. Add,
 * remove and the finalizer each lock on the provider.
 */
namespace ValsaVel
{
	using System;
	using System.Collections;

	internal sealed partial class _DAstCheckBoxControlEvents_EventProvider : ValsaVel._DAstCheckBoxControlEvents_Event, System.IDisposable
	{
		private void Init()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint objConnectionPoint = null;

			System.Guid IID__DAstCheckBoxControlEventsGuid =
			new System.Guid(new byte[] { 0xAA, 0x71, 0xA2, 0x74, 0xD6, 0x92, 0xAE, 0x42, 0xBA, 0x00, 0x5E, 0xDB, 0x2C, 0x13, 0x26, 0xAA });

			// The GUID built above is the event interface's IID, passed by ref as the COM call
			// requires; the container returns the matching connection point.
			m_ConnectionPointContainer.FindConnectionPoint(ref IID__DAstCheckBoxControlEventsGuid, out objConnectionPoint);
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)objConnectionPoint;
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}
		public void add_Click(ValsaVel._DAstCheckBoxControlEvents_ClickEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
					Init();

				ValsaVel._DAstCheckBoxControlEvents_SinkHelper eventSinkHelper = new ValsaVel._DAstCheckBoxControlEvents_SinkHelper();
				// Advise writes its cookie straight into the sink helper, and Unadvise later needs
				// it to detach exactly this sink; adding the same handler twice gives two sinks
				// and two cookies.
				m_ConnectionPoint.Advise(eventSinkHelper, out eventSinkHelper.m_dwCookie);
				eventSinkHelper.m_ClickDelegate = handler;
				m_aEventSinkHelpers.Add(eventSinkHelper);
			}
		}

		public void remove_Click(ValsaVel._DAstCheckBoxControlEvents_ClickEventHandler handler)
		{
			lock (this)
			{
				if (m_aEventSinkHelpers == null)
					return;

				int cnt = m_aEventSinkHelpers.Count;

				for (int index = 0; index < cnt; index++)
				{
					ValsaVel._DAstCheckBoxControlEvents_SinkHelper eventSinkHelper =
					(ValsaVel._DAstCheckBoxControlEvents_SinkHelper)m_aEventSinkHelpers[index];

					if ((null != eventSinkHelper.m_ClickDelegate) && (eventSinkHelper.m_ClickDelegate.Equals(handler)))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);

						// cnt was taken before RemoveAt, so 1 means the list is now empty; with
						// two sinks, removing one leaves the connection point open.
						if (cnt == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
		}

		System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		System.Collections.ArrayList m_aEventSinkHelpers;
		System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
		public _DAstCheckBoxControlEvents_EventProvider(object containerInstance)
		{
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)containerInstance;
		}


		/// <summary>
		/// Unadvises every remaining sink and releases the connection point; Dispose runs it too.
		/// </summary>
		~_DAstCheckBoxControlEvents_EventProvider()
		{
			lock (this)
			{
				if (m_ConnectionPoint != null)
				{
					foreach (_DAstCheckBoxControlEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
					m_ConnectionPoint = null;
					m_aEventSinkHelpers = null;
				}
			}
		}

		#region IDisposable Members

		public void Dispose()
		{
			// Runs the finalizer body through reflection to detach now, then suppresses
			// finalization so it does not run a second time.
			typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
			GC.SuppressFinalize(this);
		}

		#endregion
	}
}
