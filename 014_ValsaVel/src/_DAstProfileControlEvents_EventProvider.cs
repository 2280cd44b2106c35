/*
 * Bridges three events of a COM profile control, ProfileChanged, CheckPressed and DropDown, to
 * .NET delegates. All three share one connection point and one list of sink helpers: each
 * subscription creates its own helper with only that event's delegate set, advises it and stores
 * the cookie. Unsubscribing looks only at helpers whose delegate for that event is set and equals
 * the handler, then removes and unadvises the first one. The connection point is released only
 * when the last helper of any event goes, and the next subscription then calls Init again. Every
 * add, remove and the finalizer lock on the provider.
 */
namespace ValsaVel
{
	using System;
	using System.Collections;

	internal sealed partial class _DAstProfileControlEvents_EventProvider : ValsaVel._DAstProfileControlEvents_Event, System.IDisposable
	{
		/// <summary>
		/// Runs lazily on the first add after construction or after a full release; it looks up the
		/// connection point and starts a fresh empty list.
		/// </summary>
		private void Init()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint objConnectionPoint = null;

			System.Guid IID__DAstProfileControlEventsGuid =
			new System.Guid(new byte[] { 0x59, 0xE2, 0xD7, 0x59, 0x9C, 0x92, 0xB4, 0x40, 0x99, 0x00, 0x65, 0x1F, 0x26, 0x00, 0xE5, 0xA8 });

			m_ConnectionPointContainer.FindConnectionPoint(ref IID__DAstProfileControlEventsGuid, out objConnectionPoint);
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)objConnectionPoint;
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}
		public void add_ProfileChanged(ValsaVel._DAstProfileControlEvents_ProfileChangedEventHandler handler)
		{
			lock (this)
			{
				// A null connection point means nothing is advised right now, either before the
				// first subscription or after the last one was removed.
				if (m_ConnectionPoint == null)
					Init();

				ValsaVel._DAstProfileControlEvents_SinkHelper eventSinkHelper = new ValsaVel._DAstProfileControlEvents_SinkHelper();
				// The cookie from Advise is kept on the helper; the COM source will call this
				// helper's methods, which forward only to the delegate set next.
				m_ConnectionPoint.Advise(eventSinkHelper, out eventSinkHelper.m_dwCookie);
				eventSinkHelper.m_ProfileChangedDelegate = handler;
				m_aEventSinkHelpers.Add(eventSinkHelper);
			}
		}

		public void remove_ProfileChanged(ValsaVel._DAstProfileControlEvents_ProfileChangedEventHandler handler)
		{
			lock (this)
			{
				// A null list means no subscription is active, so removing any handler, even one
				// never added, returns at once.
				if (m_aEventSinkHelpers == null)
					return;

				int cnt = m_aEventSinkHelpers.Count;

				for (int index = 0; index < cnt; index++)
				{
					ValsaVel._DAstProfileControlEvents_SinkHelper eventSinkHelper =
					(ValsaVel._DAstProfileControlEvents_SinkHelper)m_aEventSinkHelpers[index];

					// Helpers made for CheckPressed or DropDown leave this delegate null and are
					// skipped.
					if ((null != eventSinkHelper.m_ProfileChangedDelegate) && (eventSinkHelper.m_ProfileChangedDelegate.Equals(handler)))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);

						// The count covers sinks for all three events: with a ProfileChanged sink
						// and a DropDown sink, removing ProfileChanged sees cnt 2 and keeps the
						// connection point open for DropDown.
						if (cnt == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						// Break stops after the first match, so a handler added twice must be
						// removed twice; it also leaves the loop before the stale count and index
						// could be used after RemoveAt.
						break;
					}
				}
			}
		}

		public void add_CheckPressed(ValsaVel._DAstProfileControlEvents_CheckPressedEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
					Init();

				ValsaVel._DAstProfileControlEvents_SinkHelper eventSinkHelper = new ValsaVel._DAstProfileControlEvents_SinkHelper();
				m_ConnectionPoint.Advise(eventSinkHelper, out eventSinkHelper.m_dwCookie);
				eventSinkHelper.m_CheckPressedDelegate = handler;
				m_aEventSinkHelpers.Add(eventSinkHelper);
			}
		}

		public void remove_CheckPressed(ValsaVel._DAstProfileControlEvents_CheckPressedEventHandler handler)
		{
			lock (this)
			{
				if (m_aEventSinkHelpers == null)
					return;

				int cnt = m_aEventSinkHelpers.Count;

				for (int index = 0; index < cnt; index++)
				{
					ValsaVel._DAstProfileControlEvents_SinkHelper eventSinkHelper =
					(ValsaVel._DAstProfileControlEvents_SinkHelper)m_aEventSinkHelpers[index];

					if ((null != eventSinkHelper.m_CheckPressedDelegate) && (eventSinkHelper.m_CheckPressedDelegate.Equals(handler)))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);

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

		public void add_DropDown(ValsaVel._DAstProfileControlEvents_DropDownEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
					Init();

				ValsaVel._DAstProfileControlEvents_SinkHelper eventSinkHelper = new ValsaVel._DAstProfileControlEvents_SinkHelper();
				m_ConnectionPoint.Advise(eventSinkHelper, out eventSinkHelper.m_dwCookie);
				eventSinkHelper.m_DropDownDelegate = handler;
				m_aEventSinkHelpers.Add(eventSinkHelper);
			}
		}

		public void remove_DropDown(ValsaVel._DAstProfileControlEvents_DropDownEventHandler handler)
		{
			lock (this)
			{
				if (m_aEventSinkHelpers == null)
					return;

				int cnt = m_aEventSinkHelpers.Count;

				for (int index = 0; index < cnt; index++)
				{
					ValsaVel._DAstProfileControlEvents_SinkHelper eventSinkHelper =
					(ValsaVel._DAstProfileControlEvents_SinkHelper)m_aEventSinkHelpers[index];

					if ((null != eventSinkHelper.m_DropDownDelegate) && (eventSinkHelper.m_DropDownDelegate.Equals(handler)))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);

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
		public _DAstProfileControlEvents_EventProvider(object containerInstance)
		{
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)containerInstance;
		}


		/// <summary>
		/// Unadvises every remaining sink and releases the connection point; Dispose runs it too.
		/// </summary>
		~_DAstProfileControlEvents_EventProvider()
		{
			lock (this)
			{
				if (m_ConnectionPoint != null)
				{
					foreach (_DAstProfileControlEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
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
			// Runs the finalizer body through reflection to detach now; GC.SuppressFinalize
			// afterwards keeps the finalizer from running again at collection.
			typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
			GC.SuppressFinalize(this);
		}

		#endregion
	}
}
