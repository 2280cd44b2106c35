using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Threading;
using CultureInfo = System.Globalization.CultureInfo;
using _DPelnelinOCXGridEvents = ValsaVel._DAstOCXGridEvents;
using _DPelnelinOCXGridEvents_Event = ValsaVel._DAstOCXGridEvents_Event;
using _DPelnelinOCXGridEvents_OnLButtonDblClkEventHandler = ValsaVel._DAstOCXGridEvents_OnLButtonDblClkEventHandler;
using _DPelnelinOCXGridEvents_OnGridCellEditedEventHandler = ValsaVel._DAstOCXGridEvents_OnGridCellEditedEventHandler;
using _DPelnelinOCXGridEvents_OnFillComboItemsEventHandler = ValsaVel._DAstOCXGridEvents_OnFillComboItemsEventHandler;
using _DPelnelinOCXGridEvents_OnFillListItemsEventHandler = ValsaVel._DAstOCXGridEvents_OnFillListItemsEventHandler;
using _DPelnelinOCXGridEvents_OnCheckBoxClickedEventHandler = ValsaVel._DAstOCXGridEvents_OnCheckBoxClickedEventHandler;

namespace ValsaVel
{
	// class dispinterface _DPelnelinOCXGridEvents
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class _DPelnelinOCXGridEvents_SinkHelper : _DPelnelinOCXGridEvents
	{
		/// <summary>
		/// Every helper has all five delegate fields, but each add sets exactly one. A remove for
		/// one event therefore never matches a helper made for another.
		/// </summary>
		public _DPelnelinOCXGridEvents_OnLButtonDblClkEventHandler m_OnLButtonDblClkDelegate = null;
		public _DPelnelinOCXGridEvents_OnGridCellEditedEventHandler m_OnGridCellEditedDelegate = null;
		public _DPelnelinOCXGridEvents_OnFillComboItemsEventHandler m_OnFillComboItemsDelegate = null;
		public _DPelnelinOCXGridEvents_OnFillListItemsEventHandler m_OnFillListItemsDelegate = null;
		public _DPelnelinOCXGridEvents_OnCheckBoxClickedEventHandler m_OnCheckBoxClickedDelegate = null;
		/// <summary>
		/// Cookie returned by Advise. Unadvise needs it to break exactly this sink's connection.
		/// </summary>
		public int m_dwCookie = 0;

		internal _DPelnelinOCXGridEvents_SinkHelper()
		{
		}

		/// <summary>
		/// Each forwarding method checks its own field. The four fields left null in a helper make
		/// those calls no-ops, so the control reaches each handler only through its own helper.
		/// </summary>
		public void OnLButtonDblClk()
		{
			if (m_OnLButtonDblClkDelegate != null)
				m_OnLButtonDblClkDelegate();
		}
		/// <summary>
		/// Both ids are passed through unchanged. Their meaning is defined by the control.
		/// </summary>
		public void OnGridCellEdited(int iPropId, int iPropType)
		{
			if (m_OnGridCellEditedDelegate != null)
				m_OnGridCellEditedDelegate(iPropId, iPropType);
		}
		public void OnFillComboItems(int iPropId)
		{
			if (m_OnFillComboItemsDelegate != null)
				m_OnFillComboItemsDelegate(iPropId);
		}
		public void OnFillListItems(int iPropId)
		{
			if (m_OnFillListItemsDelegate != null)
				m_OnFillListItemsDelegate(iPropId);
		}
		/// <summary>
		/// The short parameter is forwarded as received. No conversion happens here.
		/// </summary>
		public void OnCheckBoxClicked(int iRow, int iTypeInCell, short nCheck)
		{
			if (m_OnCheckBoxClickedDelegate != null)
				m_OnCheckBoxClickedDelegate(iRow, iTypeInCell, nCheck);
		}
	}

	// dispinterface _DPelnelinOCXGridEvents
	// This class handles event management for dispinterface _DPelnelinOCXGridEvents
	internal sealed class _DPelnelinOCXGridEvents_EventProvider : _DPelnelinOCXGridEvents_Event, IDisposable
	{
		// Private variables

		// IConnectionPointContainer object for managing connection points
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		// ArrayList of EventSinkHelper objects that help manage sinks
		private ArrayList m_aEventSinkHelpers;
		// Connection point for this event interface
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		// Constructor
		public _DPelnelinOCXGridEvents_EventProvider (object objSource)
		{
			// Throws InvalidCastException if the source does not implement
			// IConnectionPointContainer.
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) objSource;
		}

		// Initializes the connection point
		private void Init ()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint ConnectionPoint = null;
			// All five events share this one connection point and one helper list. Releasing it
			// affects every event type at once.
			Guid _InterfaceGUID = new Guid("{C64A65A8-AD9A-4856-8218-1180EEFCDE65}");

			try
			{
				// Get the connection point for this outgoing interface
				m_ConnectionPointContainer.FindConnectionPoint(ref _InterfaceGUID, out ConnectionPoint);
			}
			finally
			{
				// Assigned even if FindConnectionPoint throws. A failed lookup leaves the field
				// null, so the next add retries Init.
				m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) ConnectionPoint;
			}

			// Construct event sink stubs
			m_aEventSinkHelpers = new ArrayList();
		}

		// Event Add/Remove methods

		public void add_OnLButtonDblClk(_DPelnelinOCXGridEvents_OnLButtonDblClkEventHandler h)
		{
			// Critical section to ensure that events are added properly
			Monitor.Enter(this);

			try
			{
				// The lookup happens lazily. It runs again after the last helper of any event type
				// has been removed.
				if (m_ConnectionPoint == null)
					Init();

				_DPelnelinOCXGridEvents_SinkHelper EventSinkHelper = new _DPelnelinOCXGridEvents_SinkHelper();

				// If Advise throws, the helper never enters the list, so remove has nothing to
				// unadvise.
				m_ConnectionPoint.Advise(EventSinkHelper, out EventSinkHelper.m_dwCookie);
				// Assigned after Advise. A double-click that arrives in between finds null and is
				// dropped.
				EventSinkHelper.m_OnLButtonDblClkDelegate = h;
				m_aEventSinkHelpers.Add(EventSinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_OnLButtonDblClk(_DPelnelinOCXGridEvents_OnLButtonDblClkEventHandler h)
		{
			// Critical section to ensure that events are removed properly
			Monitor.Enter(this);
	
			try
			{
				// Find helper which is paired to this event handler
				if (m_aEventSinkHelpers != null)
				{
					// This counts helpers of all five event types, before removal. length <= 1
					// means no handler of any kind remains.
					int length = m_aEventSinkHelpers.Count;
	
					for (int j = 0; j < length; ++j)
					{
						_DPelnelinOCXGridEvents_SinkHelper h2 = (_DPelnelinOCXGridEvents_SinkHelper) m_aEventSinkHelpers[j];

						// Matched by delegate equality. A handler added twice needs two removes.
						if ((h2.m_OnLButtonDblClkDelegate != null) && (h2.m_OnLButtonDblClkDelegate.Equals(h)))
						{
							// Found a helper that matches the delegate, so unadvise the connection point
							m_aEventSinkHelpers.RemoveAt(j);
							m_ConnectionPoint.Unadvise(h2.m_dwCookie);
	
							// If only one helper is left in the list, release the connection point and drain the list
							if (length <= 1)
							{
								// Both fields become null. A later add of any event runs Init
								// again.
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

		public void add_OnGridCellEdited(_DPelnelinOCXGridEvents_OnGridCellEditedEventHandler h)
		{
			// Critical section to ensure that events are added properly
			Monitor.Enter(this);

			try
			{
				if (m_ConnectionPoint == null)
					Init();

				_DPelnelinOCXGridEvents_SinkHelper EventSinkHelper = new _DPelnelinOCXGridEvents_SinkHelper();

				// The cookie is written straight into the helper, which is the only place remove
				// can find it.
				m_ConnectionPoint.Advise(EventSinkHelper, out EventSinkHelper.m_dwCookie);
				EventSinkHelper.m_OnGridCellEditedDelegate = h;
				m_aEventSinkHelpers.Add(EventSinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_OnGridCellEdited(_DPelnelinOCXGridEvents_OnGridCellEditedEventHandler h)
		{
			// Critical section to ensure that events are removed properly
			Monitor.Enter(this);
	
			try
			{
				// Find helper which is paired to this event handler
				if (m_aEventSinkHelpers != null)
				{
					// This counts helpers of every event type, so the connection point survives
					// while any other handler remains.
					int length = m_aEventSinkHelpers.Count;
	
					for (int j = 0; j < length; ++j)
					{
						_DPelnelinOCXGridEvents_SinkHelper h2 = (_DPelnelinOCXGridEvents_SinkHelper) m_aEventSinkHelpers[j];

						// Only helpers created by add_OnGridCellEdited have this field set.
						if ((h2.m_OnGridCellEditedDelegate != null) && (h2.m_OnGridCellEditedDelegate.Equals(h)))
						{
							// Found a helper that matches the delegate, so unadvise the connection point
							m_aEventSinkHelpers.RemoveAt(j);
							m_ConnectionPoint.Unadvise(h2.m_dwCookie);
	
							// If only one helper is left in the list, release the connection point and drain the list
							if (length <= 1)
							{
								// The shared connection point is released only when this helper
								// was the last of all types.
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

		public void add_OnFillComboItems(_DPelnelinOCXGridEvents_OnFillComboItemsEventHandler h)
		{
			// Critical section to ensure that events are added properly
			Monitor.Enter(this);

			try
			{
				if (m_ConnectionPoint == null)
					Init();

				_DPelnelinOCXGridEvents_SinkHelper EventSinkHelper = new _DPelnelinOCXGridEvents_SinkHelper();

				// A failure here leaves the list unchanged, and the lock is still released by
				// finally.
				m_ConnectionPoint.Advise(EventSinkHelper, out EventSinkHelper.m_dwCookie);
				EventSinkHelper.m_OnFillComboItemsDelegate = h;
				m_aEventSinkHelpers.Add(EventSinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_OnFillComboItems(_DPelnelinOCXGridEvents_OnFillComboItemsEventHandler h)
		{
			// Critical section to ensure that events are removed properly
			Monitor.Enter(this);
	
			try
			{
				// Find helper which is paired to this event handler
				if (m_aEventSinkHelpers != null)
				{
					// The count is taken before RemoveAt. The loop breaks right after removing, so
					// the index shift does not matter.
					int length = m_aEventSinkHelpers.Count;
	
					for (int j = 0; j < length; ++j)
					{
						_DPelnelinOCXGridEvents_SinkHelper h2 = (_DPelnelinOCXGridEvents_SinkHelper) m_aEventSinkHelpers[j];

						// Only helpers created by add_OnFillComboItems have this field set.
						if ((h2.m_OnFillComboItemsDelegate != null) && (h2.m_OnFillComboItemsDelegate.Equals(h)))
						{
							// Found a helper that matches the delegate, so unadvise the connection point
							m_aEventSinkHelpers.RemoveAt(j);
							m_ConnectionPoint.Unadvise(h2.m_dwCookie);
	
							// If only one helper is left in the list, release the connection point and drain the list
							if (length <= 1)
							{
								// After release, m_aEventSinkHelpers is null, so further removes
								// skip the search entirely.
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

		public void add_OnFillListItems(_DPelnelinOCXGridEvents_OnFillListItemsEventHandler h)
		{
			// Critical section to ensure that events are added properly
			Monitor.Enter(this);

			try
			{
				if (m_ConnectionPoint == null)
					Init();

				_DPelnelinOCXGridEvents_SinkHelper EventSinkHelper = new _DPelnelinOCXGridEvents_SinkHelper();

				// Each add advises a new sink. The control holds one connection per added handler.
				m_ConnectionPoint.Advise(EventSinkHelper, out EventSinkHelper.m_dwCookie);
				EventSinkHelper.m_OnFillListItemsDelegate = h;
				m_aEventSinkHelpers.Add(EventSinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_OnFillListItems(_DPelnelinOCXGridEvents_OnFillListItemsEventHandler h)
		{
			// Critical section to ensure that events are removed properly
			Monitor.Enter(this);
	
			try
			{
				// Find helper which is paired to this event handler
				if (m_aEventSinkHelpers != null)
				{
					// The count is taken before removal, so length <= 1 means the list is now
					// empty.
					int length = m_aEventSinkHelpers.Count;
	
					for (int j = 0; j < length; ++j)
					{
						_DPelnelinOCXGridEvents_SinkHelper h2 = (_DPelnelinOCXGridEvents_SinkHelper) m_aEventSinkHelpers[j];

						// Only helpers created by add_OnFillListItems have this field set.
						if ((h2.m_OnFillListItemsDelegate != null) && (h2.m_OnFillListItemsDelegate.Equals(h)))
						{
							// Found a helper that matches the delegate, so unadvise the connection point
							m_aEventSinkHelpers.RemoveAt(j);
							m_ConnectionPoint.Unadvise(h2.m_dwCookie);
	
							// If only one helper is left in the list, release the connection point and drain the list
							if (length <= 1)
							{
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

		public void add_OnCheckBoxClicked(_DPelnelinOCXGridEvents_OnCheckBoxClickedEventHandler h)
		{
			// Critical section to ensure that events are added properly
			Monitor.Enter(this);

			try
			{
				if (m_ConnectionPoint == null)
					Init();

				_DPelnelinOCXGridEvents_SinkHelper EventSinkHelper = new _DPelnelinOCXGridEvents_SinkHelper();

				// Advise comes before the list add, so a listed helper always holds a valid
				// cookie.
				m_ConnectionPoint.Advise(EventSinkHelper, out EventSinkHelper.m_dwCookie);
				EventSinkHelper.m_OnCheckBoxClickedDelegate = h;
				m_aEventSinkHelpers.Add(EventSinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_OnCheckBoxClicked(_DPelnelinOCXGridEvents_OnCheckBoxClickedEventHandler h)
		{
			// Critical section to ensure that events are removed properly
			Monitor.Enter(this);
	
			try
			{
				// Find helper which is paired to this event handler
				if (m_aEventSinkHelpers != null)
				{
					// If no handler was ever added, the list is null and removing does nothing.
					int length = m_aEventSinkHelpers.Count;
	
					for (int j = 0; j < length; ++j)
					{
						_DPelnelinOCXGridEvents_SinkHelper h2 = (_DPelnelinOCXGridEvents_SinkHelper) m_aEventSinkHelpers[j];

						// Only helpers created by add_OnCheckBoxClicked have this field set. An
						// unmatched handler is silently ignored.
						if ((h2.m_OnCheckBoxClickedDelegate != null) && (h2.m_OnCheckBoxClickedDelegate.Equals(h)))
						{
							// Found a helper that matches the delegate, so unadvise the connection point
							m_aEventSinkHelpers.RemoveAt(j);
							m_ConnectionPoint.Unadvise(h2.m_dwCookie);
	
							// If only one helper is left in the list, release the connection point and drain the list
							if (length <= 1)
							{
								// Released together with the cleared fields. The next add looks
								// the connection point up again.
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
		/// Unadvises every sink of all five events and releases the shared connection point.
		/// </summary>
		public void Dispose()
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint != null)
				{
					if (m_aEventSinkHelpers != null)
					{
						foreach (_DPelnelinOCXGridEvents_SinkHelper h2 in m_aEventSinkHelpers)
							m_ConnectionPoint.Unadvise(h2.m_dwCookie);
						m_aEventSinkHelpers.Clear();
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
