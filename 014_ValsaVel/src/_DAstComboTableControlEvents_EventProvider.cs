/*
 * Connects managed SelChange handlers to the COM event source of a container object. The
 * constructor only stores the container, and the first add_SelChange calls Init to find the
 * connection point and create the sink list. Each handler gets its own sink helper, which is
 * advised separately and kept with its cookie in m_aEventSinkHelpers. remove_SelChange unadvises
 * the first matching sink and releases the connection point once none remain, and the finalizer
 * unadvises the rest. Every path locks on this instance.
 */
namespace ValsaVel
{
	using System;
	using System.Collections;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;
	using System.Threading;

	internal sealed partial class _DAstComboTableControlEvents_EventProvider : _DAstComboTableControlEvents_Event, IDisposable
	{
		private IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Holds one sink per add call; it is null before the first add and after the last remove,
		/// in step with m_ConnectionPoint.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;

		private IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Runs under the lock only when m_ConnectionPoint is null; the GUID names the outgoing
		/// interface whose connection point the container is asked for.
		/// </summary>
		private void Init()
		{
			IConnectionPoint connectionPoint = null;
			Guid guid = new Guid(new byte[]
			{
				33, 146, 221, 138, 180, 159, 49, 76, 189, 250,
				59, 129, 152, 60, 13, 235
			});
			m_ConnectionPointContainer.FindConnectionPoint(ref guid, out connectionPoint);
			m_ConnectionPoint = (IConnectionPoint)connectionPoint;
			m_aEventSinkHelpers = new ArrayList();
		}

		public void add_SelChange(_DAstComboTableControlEvents_SelChangeEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				// A new sink is made on every call, so adding one handler twice advises twice and
				// takes two removes to undo.
				_DAstComboTableControlEvents_SinkHelper _DAstComboTableControlEvents_SinkHelper = new _DAstComboTableControlEvents_SinkHelper();
				int dwCookie = 0;
				m_ConnectionPoint.Advise(_DAstComboTableControlEvents_SinkHelper, out dwCookie);
				_DAstComboTableControlEvents_SinkHelper.m_dwCookie = dwCookie;
				_DAstComboTableControlEvents_SinkHelper.m_SelChangeDelegate = handler;
				m_aEventSinkHelpers.Add(_DAstComboTableControlEvents_SinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_SelChange(_DAstComboTableControlEvents_SelChangeEventHandler handler)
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
							_DAstComboTableControlEvents_SinkHelper _DAstComboTableControlEvents_SinkHelper = (_DAstComboTableControlEvents_SinkHelper)m_aEventSinkHelpers[index];
							// Removes only the first sink whose delegate equals handler; a handler
							// that is not in the list leaves the list and the connection
							// untouched.
							if (_DAstComboTableControlEvents_SinkHelper.m_SelChangeDelegate != null && ((Delegate)_DAstComboTableControlEvents_SinkHelper.m_SelChangeDelegate).Equals(handler))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(_DAstComboTableControlEvents_SinkHelper.m_dwCookie);
								// sinkCount is the count before removal, so this runs when the list has
								// just emptied; releasing here lets the next add call Init again.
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

		public _DAstComboTableControlEvents_EventProvider(object container)
		{
			m_ConnectionPointContainer = (IConnectionPointContainer)container;
		}

		/// <summary>
		/// Unadvises every remaining sink and releases the connection point; Dispose runs it too.
		/// </summary>
		~_DAstComboTableControlEvents_EventProvider()
		{
			lock (this)
			{
				if (m_ConnectionPoint != null)
				{
					foreach (_DAstComboTableControlEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
					m_ConnectionPoint = null;
					m_aEventSinkHelpers = null;
				}
			}
		}

		public void Dispose()
		{
			// Invokes Object.Finalize through reflection, which dispatches to the finalizer above;
			// SuppressFinalize then stops the collector from running it again.
			typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}
}
