/*
 * Routes the COM GratingChange event of a container object to managed handlers. Nothing is
 * connected until the first add_GratingChange, which runs Init to look up the connection point and
 * allocate m_aEventSinkHelpers. Every handler is wrapped in its own sink helper, which is advised
 * on that point and remembered with its cookie. Removing the last handler, or finalizing,
 * unadvises and releases the connection point, so a later add reconnects. Monitor.Enter(this) and
 * lock(this) use the same lock.
 */
namespace ValsaVel
{
	using System;
	using System.Collections;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;
	using System.Threading;

	internal sealed partial class _DAstGratingControlEvents_EventProvider : _DAstGratingControlEvents_Event, IDisposable
	{
		private IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// This is null whenever m_ConnectionPoint is null; Init creates both, and removal or
		/// finalization clears both.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;

		private IConnectionPoint m_ConnectionPoint;

		private void Init()
		{
			IConnectionPoint connectionPoint = null;
			Guid guid = new Guid(new byte[]
			{
				151, 57, 107, 90, 185, 24, 129, 67, 154, 51,
				118, 130, 195, 58, 65, 159
			});
			m_ConnectionPointContainer.FindConnectionPoint(ref guid, out connectionPoint);
			m_ConnectionPoint = (IConnectionPoint)connectionPoint;
			m_aEventSinkHelpers = new ArrayList();
		}

		public void add_GratingChange(_DAstGratingControlEvents_GratingChangeEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				// Each call advises a fresh sink, so one handler added twice holds two cookies and
				// needs two removes.
				_DAstGratingControlEvents_SinkHelper _DAstGratingControlEvents_SinkHelper = new _DAstGratingControlEvents_SinkHelper();
				int dwCookie = 0;
				m_ConnectionPoint.Advise(_DAstGratingControlEvents_SinkHelper, out dwCookie);
				_DAstGratingControlEvents_SinkHelper.m_dwCookie = dwCookie;
				_DAstGratingControlEvents_SinkHelper.m_GratingChangeDelegate = handler;
				m_aEventSinkHelpers.Add(_DAstGratingControlEvents_SinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_GratingChange(_DAstGratingControlEvents_GratingChangeEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					// The count is taken before RemoveAt: with two sinks, sinkCount is 2 and the
					// connection point stays; with one sink, it is 1 and the point is released.
					int sinkCount = m_aEventSinkHelpers.Count;
					int index = 0;
					if (0 < sinkCount)
					{
						while (true)
						{
							_DAstGratingControlEvents_SinkHelper _DAstGratingControlEvents_SinkHelper = (_DAstGratingControlEvents_SinkHelper)m_aEventSinkHelpers[index];
							// The scan stops at the first sink whose delegate equals handler; if
							// nothing matches, everything stays as it was.
							if (_DAstGratingControlEvents_SinkHelper.m_GratingChangeDelegate != null && ((Delegate)_DAstGratingControlEvents_SinkHelper.m_GratingChangeDelegate).Equals(handler))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(_DAstGratingControlEvents_SinkHelper.m_dwCookie);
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

		public _DAstGratingControlEvents_EventProvider(object container)
		{
			// The cast throws if the container does not implement IConnectionPointContainer; no
			// connection is made here.
			m_ConnectionPointContainer = (IConnectionPointContainer)container;
		}

		/// <summary>
		/// Unadvises every remaining sink and releases the connection point; Dispose runs it too.
		/// </summary>
		~_DAstGratingControlEvents_EventProvider()
		{
			lock (this)
			{
				if (m_ConnectionPoint != null)
				{
					foreach (_DAstGratingControlEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
					m_ConnectionPoint = null;
					m_aEventSinkHelpers = null;
				}
			}
		}

		public void Dispose()
		{
			typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}
}
