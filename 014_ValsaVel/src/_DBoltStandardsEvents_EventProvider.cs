/*
 * Connects managed handlers for five COM events of a container through one shared connection
 * point: BoltStandardChanged, BoltMaterialChanged, BoltSetChanged, BoltDiameterChanged and
 * BoltChanged. Each add method lazily runs Init, then advises a new sink helper whose only set
 * delegate is the one for its event, and keeps it in the single m_aEventSinkHelpers list. Each
 * remove method scans that list for a sink whose field for its own event equals the handler, so
 * sinks of other events are skipped. The connection point is released only when the list holds no
 * sink of any event, or on finalization. Every method locks on this instance.
 */
namespace ValsaVel
{
	using System;
	using System.Collections;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;
	using System.Threading;

	internal sealed partial class _DBoltStandardsEvents_EventProvider : _DBoltStandardsEvents_Event, IDisposable
	{
		/// <summary>
		/// This is only stored by the constructor and read in Init.
		/// </summary>
		private IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Shared by all five events; a sink helper stays here from its Advise until its own remove
		/// or finalization.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;

		private IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Called under the lock when m_ConnectionPoint is null; the GUID names the outgoing
		/// interface whose connection point all five events share.
		/// </summary>
		private void Init()
		{
			IConnectionPoint connectionPoint = null;
			Guid guid = new Guid(new byte[]
			{
				48, 243, 220, 139, 65, 11, 255, 79, 145, 103,
				224, 134, 126, 147, 187, 185
			});
			m_ConnectionPointContainer.FindConnectionPoint(ref guid, out connectionPoint);
			m_ConnectionPoint = (IConnectionPoint)connectionPoint;
			m_aEventSinkHelpers = new ArrayList();
		}

		/// <summary>
		/// Every add below follows the same pattern: connect lazily, advise a fresh sink, then
		/// store its cookie and handler.
		/// </summary>
		public void add_BoltStandardChanged(_DBoltStandardsEvents_BoltStandardChangedEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_DBoltStandardsEvents_SinkHelper _DBoltStandardsEvents_SinkHelper = new _DBoltStandardsEvents_SinkHelper();
				int dwCookie = 0;
				// The cookie from Advise is the only key Unadvise accepts, so it is stored on the
				// sink straight away.
				m_ConnectionPoint.Advise(_DBoltStandardsEvents_SinkHelper, out dwCookie);
				_DBoltStandardsEvents_SinkHelper.m_dwCookie = dwCookie;
				// Only this delegate field is set, so the sink's other event methods find null
				// fields and return without action.
				_DBoltStandardsEvents_SinkHelper.m_BoltStandardChangedDelegate = handler;
				m_aEventSinkHelpers.Add(_DBoltStandardsEvents_SinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_BoltStandardChanged(_DBoltStandardsEvents_BoltStandardChangedEventHandler handler)
		{
			// The lock is held across the scan, Unadvise and release, so no add can reconnect
			// midway.
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					// Count is read before RemoveAt, so sinkCount <= 1 below means the list has just
					// become empty.
					int sinkCount = m_aEventSinkHelpers.Count;
					int index = 0;
					if (0 < sinkCount)
					{
						while (true)
						{
							_DBoltStandardsEvents_SinkHelper _DBoltStandardsEvents_SinkHelper = (_DBoltStandardsEvents_SinkHelper)m_aEventSinkHelpers[index];
							if (_DBoltStandardsEvents_SinkHelper.m_BoltStandardChangedDelegate != null && ((Delegate)_DBoltStandardsEvents_SinkHelper.m_BoltStandardChangedDelegate).Equals(handler))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(_DBoltStandardsEvents_SinkHelper.m_dwCookie);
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

		/// <summary>
		/// A handler added for BoltMaterialChanged gets its own sink, even if a sink for another
		/// event already exists.
		/// </summary>
		public void add_BoltMaterialChanged(_DBoltStandardsEvents_BoltMaterialChangedEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_DBoltStandardsEvents_SinkHelper _DBoltStandardsEvents_SinkHelper = new _DBoltStandardsEvents_SinkHelper();
				int dwCookie = 0;
				m_ConnectionPoint.Advise(_DBoltStandardsEvents_SinkHelper, out dwCookie);
				_DBoltStandardsEvents_SinkHelper.m_dwCookie = dwCookie;
				_DBoltStandardsEvents_SinkHelper.m_BoltMaterialChangedDelegate = handler;
				m_aEventSinkHelpers.Add(_DBoltStandardsEvents_SinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Tests only m_BoltMaterialChangedDelegate, so a sink registered by another add is never
		/// taken out by this remove.
		/// </summary>
		public void remove_BoltMaterialChanged(_DBoltStandardsEvents_BoltMaterialChangedEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int sinkCount = m_aEventSinkHelpers.Count;
					int index = 0;
					if (0 < sinkCount)
					{
						while (true)
						{
							_DBoltStandardsEvents_SinkHelper _DBoltStandardsEvents_SinkHelper = (_DBoltStandardsEvents_SinkHelper)m_aEventSinkHelpers[index];
							if (_DBoltStandardsEvents_SinkHelper.m_BoltMaterialChangedDelegate != null && ((Delegate)_DBoltStandardsEvents_SinkHelper.m_BoltMaterialChangedDelegate).Equals(handler))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(_DBoltStandardsEvents_SinkHelper.m_dwCookie);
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

		/// <summary>
		/// BoltSetChanged sinks join the same list, and the connection point found earlier by
		/// another add is reused.
		/// </summary>
		public void add_BoltSetChanged(_DBoltStandardsEvents_BoltSetChangedEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_DBoltStandardsEvents_SinkHelper _DBoltStandardsEvents_SinkHelper = new _DBoltStandardsEvents_SinkHelper();
				int dwCookie = 0;
				m_ConnectionPoint.Advise(_DBoltStandardsEvents_SinkHelper, out dwCookie);
				_DBoltStandardsEvents_SinkHelper.m_dwCookie = dwCookie;
				_DBoltStandardsEvents_SinkHelper.m_BoltSetChangedDelegate = handler;
				m_aEventSinkHelpers.Add(_DBoltStandardsEvents_SinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_BoltSetChanged(_DBoltStandardsEvents_BoltSetChangedEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int sinkCount = m_aEventSinkHelpers.Count;
					int index = 0;
					if (0 < sinkCount)
					{
						while (true)
						{
							_DBoltStandardsEvents_SinkHelper _DBoltStandardsEvents_SinkHelper = (_DBoltStandardsEvents_SinkHelper)m_aEventSinkHelpers[index];
							if (_DBoltStandardsEvents_SinkHelper.m_BoltSetChangedDelegate != null && ((Delegate)_DBoltStandardsEvents_SinkHelper.m_BoltSetChangedDelegate).Equals(handler))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(_DBoltStandardsEvents_SinkHelper.m_dwCookie);
								// Example: after add_BoltStandardChanged and add_BoltSetChanged,
								// sinkCount is 2. Removing the BoltSetChanged handler skips index
								// 0, whose set field is null, removes index 1, and keeps the point
								// because 2 > 1.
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

		/// <summary>
		/// Identical to the other adds, apart from the delegate field that is filled in.
		/// </summary>
		public void add_BoltDiameterChanged(_DBoltStandardsEvents_BoltDiameterChangedEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_DBoltStandardsEvents_SinkHelper _DBoltStandardsEvents_SinkHelper = new _DBoltStandardsEvents_SinkHelper();
				int dwCookie = 0;
				m_ConnectionPoint.Advise(_DBoltStandardsEvents_SinkHelper, out dwCookie);
				_DBoltStandardsEvents_SinkHelper.m_dwCookie = dwCookie;
				_DBoltStandardsEvents_SinkHelper.m_BoltDiameterChangedDelegate = handler;
				m_aEventSinkHelpers.Add(_DBoltStandardsEvents_SinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first sink whose BoltDiameterChanged delegate equals handler; an unmatched
		/// handler changes nothing.
		/// </summary>
		public void remove_BoltDiameterChanged(_DBoltStandardsEvents_BoltDiameterChangedEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int sinkCount = m_aEventSinkHelpers.Count;
					int index = 0;
					if (0 < sinkCount)
					{
						while (true)
						{
							_DBoltStandardsEvents_SinkHelper _DBoltStandardsEvents_SinkHelper = (_DBoltStandardsEvents_SinkHelper)m_aEventSinkHelpers[index];
							if (_DBoltStandardsEvents_SinkHelper.m_BoltDiameterChangedDelegate != null && ((Delegate)_DBoltStandardsEvents_SinkHelper.m_BoltDiameterChangedDelegate).Equals(handler))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(_DBoltStandardsEvents_SinkHelper.m_dwCookie);
								// sinkCount is 1 here only if this was the last sink of any event,
								// so the point is released and the next add of any event calls
								// Init again.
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

		/// <summary>
		/// The same handler added to both BoltChanged and another event yields two sinks, each
		/// removed by its own remove method.
		/// </summary>
		public void add_BoltChanged(_DBoltStandardsEvents_BoltChangedEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_DBoltStandardsEvents_SinkHelper _DBoltStandardsEvents_SinkHelper = new _DBoltStandardsEvents_SinkHelper();
				int dwCookie = 0;
				m_ConnectionPoint.Advise(_DBoltStandardsEvents_SinkHelper, out dwCookie);
				_DBoltStandardsEvents_SinkHelper.m_dwCookie = dwCookie;
				_DBoltStandardsEvents_SinkHelper.m_BoltChangedDelegate = handler;
				m_aEventSinkHelpers.Add(_DBoltStandardsEvents_SinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_BoltChanged(_DBoltStandardsEvents_BoltChangedEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int sinkCount = m_aEventSinkHelpers.Count;
					int index = 0;
					if (0 < sinkCount)
					{
						while (true)
						{
							_DBoltStandardsEvents_SinkHelper _DBoltStandardsEvents_SinkHelper = (_DBoltStandardsEvents_SinkHelper)m_aEventSinkHelpers[index];
							// Delegate.Equals compares target and method, so a new delegate for
							// the same method and object still matches.
							if (_DBoltStandardsEvents_SinkHelper.m_BoltChangedDelegate != null && ((Delegate)_DBoltStandardsEvents_SinkHelper.m_BoltChangedDelegate).Equals(handler))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(_DBoltStandardsEvents_SinkHelper.m_dwCookie);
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

		/// <summary>
		/// Casts the container at construction, so a wrong object fails here; the connection point
		/// is not requested until the first add.
		/// </summary>
		public _DBoltStandardsEvents_EventProvider(object container)
		{
			m_ConnectionPointContainer = (IConnectionPointContainer)container;
		}

		/// <summary>
		/// Unadvises every remaining sink and releases the connection point; Dispose runs it too.
		/// </summary>
		~_DBoltStandardsEvents_EventProvider()
		{
			// Takes the same lock as the add and remove methods.
			lock (this)
			{
				if (m_ConnectionPoint != null)
				{
					// Unadvises sinks of all five events alike, using the cookie each one kept
					// from its Advise.
					foreach (_DBoltStandardsEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
					m_ConnectionPoint = null;
					m_aEventSinkHelpers = null;
				}
			}
		}

		public void Dispose()
		{
			// Calls Object.Finalize through reflection, which virtual dispatch routes to the
			// finalizer above, then calls SuppressFinalize so the collector does not run it a
			// second time.
			typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}
}
