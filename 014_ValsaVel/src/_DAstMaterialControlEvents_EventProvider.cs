/*
 * Links managed SelChange handlers to the COM event source of a container, with one sink helper
 * per handler. The constructor keeps only the container, and Init, run by the first add_SelChange,
 * finds the connection point and creates the sink list. Adds advise a new sink and store its
 * cookie, and removes unadvise the first sink holding an equal delegate. The connection point is
 * released when the list empties or the object is finalized. Access to the list and the point is
 * serialized by locking this instance.
 */
namespace ValsaVel
{
	using System;
	using System.Collections;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;
	using System.Threading;

	internal sealed partial class _DAstMaterialControlEvents_EventProvider : _DAstMaterialControlEvents_Event, IDisposable
	{
		private IConnectionPointContainer m_ConnectionPointContainer;

		private ArrayList m_aEventSinkHelpers;

		private IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Entered only from add, under the lock; the GUID identifies the event interface for which
		/// the container must expose a connection point.
		/// </summary>
		private void Init()
		{
			IConnectionPoint connectionPoint = null;
			Guid guid = new Guid(new byte[]
			{
				142, 141, 213, 30, 86, 196, 181, 75, 183, 68,
				101, 111, 38, 177, 10, 51
			});
			m_ConnectionPointContainer.FindConnectionPoint(ref guid, out connectionPoint);
			m_ConnectionPoint = (IConnectionPoint)connectionPoint;
			m_aEventSinkHelpers = new ArrayList();
		}

		public void add_SelChange(_DAstMaterialControlEvents_SelChangeEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_DAstMaterialControlEvents_SinkHelper _DAstMaterialControlEvents_SinkHelper = new _DAstMaterialControlEvents_SinkHelper();
				int dwCookie = 0;
				// The cookie that Advise returns is kept on the sink, because Unadvise later needs
				// it to end exactly this registration.
				m_ConnectionPoint.Advise(_DAstMaterialControlEvents_SinkHelper, out dwCookie);
				_DAstMaterialControlEvents_SinkHelper.m_dwCookie = dwCookie;
				_DAstMaterialControlEvents_SinkHelper.m_SelChangeDelegate = handler;
				m_aEventSinkHelpers.Add(_DAstMaterialControlEvents_SinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_SelChange(_DAstMaterialControlEvents_SelChangeEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					// A null list here means no handler is registered, so removal does nothing.
					int sinkCount = m_aEventSinkHelpers.Count;
					int index = 0;
					if (0 < sinkCount)
					{
						while (true)
						{
							_DAstMaterialControlEvents_SinkHelper _DAstMaterialControlEvents_SinkHelper = (_DAstMaterialControlEvents_SinkHelper)m_aEventSinkHelpers[index];
							// Delegate equality, not reference identity, decides the match, and
							// only the first equal sink is removed.
							if (_DAstMaterialControlEvents_SinkHelper.m_SelChangeDelegate != null && ((Delegate)_DAstMaterialControlEvents_SinkHelper.m_SelChangeDelegate).Equals(handler))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(_DAstMaterialControlEvents_SinkHelper.m_dwCookie);
								if (sinkCount <= 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
							index++;
							if (index >= sinkCount)
							{
								break;
							}
						}
					}
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public _DAstMaterialControlEvents_EventProvider(object container)
		{
			m_ConnectionPointContainer = (IConnectionPointContainer)container;
		}

		/// <summary>
		/// Unadvises every remaining sink and releases the connection point; Dispose runs it too.
		/// </summary>
		~_DAstMaterialControlEvents_EventProvider()
		{
			lock (this)
			{
				if (m_ConnectionPoint != null)
				{
					foreach (_DAstMaterialControlEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
					m_ConnectionPoint = null;
					m_aEventSinkHelpers = null;
				}
			}
		}

		public void Dispose()
		{
			// Invoking Object.Finalize by reflection dispatches to the finalizer above;
			// SuppressFinalize then stops the collector from running it a second time.
			typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}
}
