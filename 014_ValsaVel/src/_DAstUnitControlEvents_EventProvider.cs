/*
 * Forwards the COM ValueChanged event of a container object to managed handlers. The connection
 * point is fetched lazily by Init on the first add_ValueChanged and is released again once
 * remove_ValueChanged has unadvised the last sink. Each handler gets its own sink helper, advised
 * separately, with the returned cookie stored on it for the later Unadvise. The finalizer
 * unadvises any sinks still in the list. All of these paths lock on this instance.
 */
namespace ValsaVel
{
	using System;
	using System.Collections;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;
	using System.Threading;

	internal sealed partial class _DAstUnitControlEvents_EventProvider : _DAstUnitControlEvents_Event, IDisposable
	{
		private IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// This is null exactly when m_ConnectionPoint is null, and every sink in it is currently
		/// advised on that point.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;

		private IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Allocates the list together with the connection point, so both are non-null whenever any
		/// sink exists.
		/// </summary>
		private void Init()
		{
			IConnectionPoint connectionPoint = null;
			Guid guid = new Guid(new byte[]
			{
				202, 219, 114, 24, 155, 131, 135, 69, 156, 8,
				252, 202, 183, 72, 132, 150
			});
			m_ConnectionPointContainer.FindConnectionPoint(ref guid, out connectionPoint);
			m_ConnectionPoint = (IConnectionPoint)connectionPoint;
			m_aEventSinkHelpers = new ArrayList();
		}

		public void add_ValueChanged(_DAstUnitControlEvents_ValueChangedEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_DAstUnitControlEvents_SinkHelper _DAstUnitControlEvents_SinkHelper = new _DAstUnitControlEvents_SinkHelper();
				int dwCookie = 0;
				// If Advise fails, the exception leaves through finally and the sink is never
				// added to the list.
				m_ConnectionPoint.Advise(_DAstUnitControlEvents_SinkHelper, out dwCookie);
				_DAstUnitControlEvents_SinkHelper.m_dwCookie = dwCookie;
				_DAstUnitControlEvents_SinkHelper.m_ValueChangedDelegate = handler;
				m_aEventSinkHelpers.Add(_DAstUnitControlEvents_SinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_ValueChanged(_DAstUnitControlEvents_ValueChangedEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					// Count taken before RemoveAt; sinkCount <= 1 means the last sink just left, so the
					// connection point is released and the next add reconnects.
					int sinkCount = m_aEventSinkHelpers.Count;
					int index = 0;
					if (0 < sinkCount)
					{
						while (true)
						{
							_DAstUnitControlEvents_SinkHelper _DAstUnitControlEvents_SinkHelper = (_DAstUnitControlEvents_SinkHelper)m_aEventSinkHelpers[index];
							// A handler that was never added, or was already removed, matches
							// nothing, and the loop ends after sinkCount steps.
							if (_DAstUnitControlEvents_SinkHelper.m_ValueChangedDelegate != null && ((Delegate)_DAstUnitControlEvents_SinkHelper.m_ValueChangedDelegate).Equals(handler))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(_DAstUnitControlEvents_SinkHelper.m_dwCookie);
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

		public _DAstUnitControlEvents_EventProvider(object container)
		{
			m_ConnectionPointContainer = (IConnectionPointContainer)container;
		}

		/// <summary>
		/// Unadvises every remaining sink and releases the connection point; Dispose runs it too.
		/// </summary>
		~_DAstUnitControlEvents_EventProvider()
		{
			// Uses the same lock as Monitor.Enter(this) in add and remove.
			lock (this)
			{
				if (m_ConnectionPoint != null)
				{
					foreach (_DAstUnitControlEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
					m_ConnectionPoint = null;
					m_aEventSinkHelpers = null;
				}
			}
		}

		public void Dispose()
		{
			// Reflection on Object.Finalize dispatches to the finalizer above; SuppressFinalize
			// then prevents the collector from calling it again.
			typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}
}
