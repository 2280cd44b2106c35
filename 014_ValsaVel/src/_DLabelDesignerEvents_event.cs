using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Threading;
using CultureInfo = System.Globalization.CultureInfo;

namespace ValsaVel
{
	// class dispinterface _DLabelDesignerEvents
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class _DLabelDesignerEvents_SinkHelper : _DLabelDesignerEvents
	{
		/// <summary>
		/// Set only after Advise succeeds. An OnTextChanged that arrives before then finds null and
		/// is dropped below.
		/// </summary>
		public _DLabelDesignerEvents_OnTextChangedEventHandler m_OnTextChangedDelegate = null;
		/// <summary>
		/// Cookie returned by Advise. Unadvise needs it to break exactly this sink's connection.
		/// </summary>
		public int m_dwCookie = 0;

		internal _DLabelDesignerEvents_SinkHelper()
		{
		}

		/// <summary>
		/// Called by the control through the connection point. There is one helper per added
		/// handler, so duplicates are each called.
		/// </summary>
		public void OnTextChanged()
		{
			if (m_OnTextChangedDelegate != null)
				m_OnTextChangedDelegate();
		}
	}

	// dispinterface _DLabelDesignerEvents
	// This class handles event management for dispinterface _DLabelDesignerEvents
	internal sealed class _DLabelDesignerEvents_EventProvider : _DLabelDesignerEvents_Event, IDisposable
	{
		// Private variables

		// IConnectionPointContainer object for managing connection points
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		// ArrayList of EventSinkHelper objects that help manage sinks
		private ArrayList m_aEventSinkHelpers;
		// Connection point for this event interface
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		// Constructor
		public _DLabelDesignerEvents_EventProvider (object objSource)
		{
			// Throws InvalidCastException if the source does not implement
			// IConnectionPointContainer.
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) objSource;
		}

		// Initializes the connection point
		private void Init ()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint ConnectionPoint = null;
			Guid _InterfaceGUID = new Guid("{2D7E932C-4677-4509-880E-C453E83366F8}");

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

		public void add_OnTextChanged(_DLabelDesignerEvents_OnTextChangedEventHandler h)
		{
			// Critical section to ensure that events are added properly
			Monitor.Enter(this);

			try
			{
				// The lookup happens on the first add, and again after the last remove has
				// released the connection point.
				if (m_ConnectionPoint == null)
					Init();

				_DLabelDesignerEvents_SinkHelper EventSinkHelper = new _DLabelDesignerEvents_SinkHelper();

				// If Advise throws, the helper is never listed, so remove has nothing to unadvise.
				m_ConnectionPoint.Advise(EventSinkHelper, out EventSinkHelper.m_dwCookie);
				EventSinkHelper.m_OnTextChangedDelegate = h;
				m_aEventSinkHelpers.Add(EventSinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_OnTextChanged(_DLabelDesignerEvents_OnTextChangedEventHandler h)
		{
			// Critical section to ensure that events are removed properly
			Monitor.Enter(this);
	
			try
			{
				// Find helper which is paired to this event handler
				if (m_aEventSinkHelpers != null)
				{
					// This is the count before removal, so length <= 1 below means the removed
					// helper was the last one.
					int length = m_aEventSinkHelpers.Count;
	
					for (int j = 0; j < length; ++j)
					{
						_DLabelDesignerEvents_SinkHelper h2 = (_DLabelDesignerEvents_SinkHelper) m_aEventSinkHelpers[j];

						// Matched by delegate equality. A handler added twice needs two removes.
						if ((h2.m_OnTextChangedDelegate != null) && (h2.m_OnTextChangedDelegate.Equals(h)))
						{
							// Found a helper that matches the delegate, so unadvise the connection point
							m_aEventSinkHelpers.RemoveAt(j);
							m_ConnectionPoint.Unadvise(h2.m_dwCookie);
	
							// If only one helper is left in the list, release the connection point and drain the list
							if (length <= 1)
							{
								// Both fields become null. Later removes do nothing until an add
								// runs Init again.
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
						_DLabelDesignerEvents_SinkHelper h2 = (_DLabelDesignerEvents_SinkHelper) m_aEventSinkHelpers[i];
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
