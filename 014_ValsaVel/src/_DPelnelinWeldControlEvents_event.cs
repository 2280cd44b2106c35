using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Threading;
using CultureInfo = System.Globalization.CultureInfo;
using _DPelnelinWeldControlEvents = ValsaVel._DAstWeldControlEvents;
using _DPelnelinWeldControlEvents_Event = ValsaVel._DAstWeldControlEvents_Event;
using _DPelnelinWeldControlEvents_SelChangeEventHandler = ValsaVel._DAstWeldControlEvents_SelChangeEventHandler;

namespace ValsaVel
{
	// class dispinterface _DPelnelinWeldControlEvents
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class _DPelnelinWeldControlEvents_SinkHelper : _DPelnelinWeldControlEvents
	{
		/// <summary>
		/// Set only after Advise succeeds. A SelChange that arrives before then finds null and is
		/// dropped by the check below.
		/// </summary>
		public _DPelnelinWeldControlEvents_SelChangeEventHandler m_SelChangeDelegate = null;
		/// <summary>
		/// Cookie returned by Advise. Unadvise needs it to break exactly this sink's connection and
		/// no other.
		/// </summary>
		public int m_dwCookie = 0;

		internal _DPelnelinWeldControlEvents_SinkHelper()
		{
		}

		/// <summary>
		/// Called by the control through the connection point. Each added handler has its own
		/// helper, so a handler added twice is called twice.
		/// </summary>
		public void SelChange(string bsTag)
		{
			if (m_SelChangeDelegate != null)
				m_SelChangeDelegate(bsTag);
		}
	}

	// dispinterface _DPelnelinWeldControlEvents
	// This class handles event management for dispinterface _DPelnelinWeldControlEvents
	internal sealed class _DPelnelinWeldControlEvents_EventProvider : _DPelnelinWeldControlEvents_Event, IDisposable
	{
		// Private variables

		// IConnectionPointContainer object for managing connection points
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		// ArrayList of EventSinkHelper objects that help manage sinks
		private ArrayList m_aEventSinkHelpers;
		// Connection point for this event interface
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		// Constructor
		public _DPelnelinWeldControlEvents_EventProvider (object objSource)
		{
			// Throws InvalidCastException here if the source does not implement
			// IConnectionPointContainer. Nothing else is checked until the first add.
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) objSource;
		}

		// Initializes the connection point
		private void Init ()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint ConnectionPoint = null;
			Guid _InterfaceGUID = new Guid("{AE1891B7-FA49-4A4E-AA24-51C455CF8B81}");

			try
			{
				// Get the connection point for this outgoing interface
				m_ConnectionPointContainer.FindConnectionPoint(ref _InterfaceGUID, out ConnectionPoint);
			}
			finally
			{
				// Runs even when FindConnectionPoint throws. The field then stays null, the helper
				// list is not created, and the next add retries Init.
				m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) ConnectionPoint;
			}

			// Construct event sink stubs
			m_aEventSinkHelpers = new ArrayList();
		}

		// Event Add/Remove methods

		public void add_SelChange(_DPelnelinWeldControlEvents_SelChangeEventHandler h)
		{
			// Critical section to ensure that events are added properly
			Monitor.Enter(this);

			try
			{
				// The connection point is looked up on the first add, and again after the last
				// remove has released it.
				if (m_ConnectionPoint == null)
					Init();

				_DPelnelinWeldControlEvents_SinkHelper EventSinkHelper = new _DPelnelinWeldControlEvents_SinkHelper();

				// If Advise throws, the helper never enters the list, so remove has nothing to
				// unadvise.
				m_ConnectionPoint.Advise(EventSinkHelper, out EventSinkHelper.m_dwCookie);
				EventSinkHelper.m_SelChangeDelegate = h;
				m_aEventSinkHelpers.Add(EventSinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_SelChange(_DPelnelinWeldControlEvents_SelChangeEventHandler h)
		{
			// Critical section to ensure that events are removed properly
			Monitor.Enter(this);
	
			try
			{
				// Find helper which is paired to this event handler
				if (m_aEventSinkHelpers != null)
				{
					// This is the count before removal, so length <= 1 below means the helper just
					// removed was the only one.
					int length = m_aEventSinkHelpers.Count;
	
					for (int j = 0; j < length; ++j)
					{
						_DPelnelinWeldControlEvents_SinkHelper h2 = (_DPelnelinWeldControlEvents_SinkHelper) m_aEventSinkHelpers[j];

						// Handlers are matched by delegate equality. If one handler was added
						// twice, each remove drops only the first matching helper.
						if ((h2.m_SelChangeDelegate != null) && (h2.m_SelChangeDelegate.Equals(h)))
						{
							// Found a helper that matches the delegate, so unadvise the connection point
							m_aEventSinkHelpers.RemoveAt(j);
							m_ConnectionPoint.Unadvise(h2.m_dwCookie);
	
							// If only one helper is left in the list, release the connection point and drain the list
							if (length <= 1)
							{
								// Both fields become null, so a later remove does nothing and a
								// later add runs Init again.
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							// Break out due to assumption that the same delegate isn't
							// registered with a single event interface more than once.
							break;
						}
					}
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		#region IDisposable Members

		/// <summary>
		/// Unadvises every remaining sink and releases the connection point.
		/// </summary>
		public void Dispose()
		{
			Monitor.Enter(this);

			try
			{
				if (m_ConnectionPoint != null)
				{
					int count = m_aEventSinkHelpers.Count;

					for (int i = 0; i < count; ++i)
					{
						_DPelnelinWeldControlEvents_SinkHelper h2 = (_DPelnelinWeldControlEvents_SinkHelper) m_aEventSinkHelpers[i];
						m_ConnectionPoint.Unadvise(h2.m_dwCookie);
					}

					Marshal.ReleaseComObject(m_ConnectionPoint);
					m_ConnectionPoint = null;
					m_aEventSinkHelpers = null;
				}
			}
			finally
			{
				Monitor.Exit(this);
			}

			GC.SuppressFinalize(this);
		}

		#endregion
	}
}
