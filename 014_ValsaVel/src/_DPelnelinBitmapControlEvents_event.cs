using System;
using System.Runtime.InteropServices;
using System.Collections;
using CultureInfo = System.Globalization.CultureInfo;
using _DPelnelinBitmapControlEvents = ValsaVel._DAstBitmapControlEvents;
using _DPelnelinBitmapControlEvents_Event = ValsaVel._DAstBitmapControlEvents_Event;

namespace ValsaVel
{
	// class dispinterface _DPelnelinBitmapControlEvents
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class _DPelnelinBitmapControlEvents_SinkHelper : _DPelnelinBitmapControlEvents
	{
		/// <summary>
		/// This is the only state. The helper defines no event methods, so nothing is ever
		/// forwarded.
		/// </summary>
		public int m_dwCookie = 0;

		internal _DPelnelinBitmapControlEvents_SinkHelper()
		{
		}
	}

	// dispinterface _DPelnelinBitmapControlEvents
	// This class handles event management for dispinterface _DPelnelinBitmapControlEvents
	internal sealed class _DPelnelinBitmapControlEvents_EventProvider : _DPelnelinBitmapControlEvents_Event, IDisposable
	{
		// Private variables

		// IConnectionPointContainer object for managing connection points
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		// ArrayList of EventSinkHelper objects that help manage sinks
		private ArrayList m_aEventSinkHelpers;
		// Connection point for this event interface
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		// Constructor
		public _DPelnelinBitmapControlEvents_EventProvider (object objSource)
		{
			// Throws InvalidCastException if the source does not implement
			// IConnectionPointContainer. Nothing else is checked.
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) objSource;
		}

		// Initializes the connection point
		private void Init ()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint ConnectionPoint = null;
			Guid _InterfaceGUID = new Guid("{DB4BE0F4-7497-4D83-A271-2B1DA3C20F6E}");

			try
			{
				// Get the connection point for this outgoing interface
				m_ConnectionPointContainer.FindConnectionPoint(ref _InterfaceGUID, out ConnectionPoint);
			}
			finally
			{
				// Assigned even if FindConnectionPoint throws, so a failed lookup leaves the field
				// null.
				m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) ConnectionPoint;
			}

			// Construct event sink stubs
			m_aEventSinkHelpers = new ArrayList();
		}

		#region IDisposable Members

		/// <summary>
		/// Releases nothing. This class has no add or remove methods, and no Advise call, so no
		/// sink is ever connected through it.
		/// </summary>
		public void Dispose()
		{
			GC.SuppressFinalize(this);
		}

		#endregion
	}
}
