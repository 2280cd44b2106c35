/*
 * Receives calls from the profile control's event source and forwards each one to its stored
 * delegate, doing nothing when that delegate is null.
 */
namespace ValsaVel
{
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class _DAstProfileControlEvents_SinkHelper : _DAstProfileControlEvents
	{
		public _DAstProfileControlEvents_ProfileChangedEventHandler m_ProfileChangedDelegate;
		public _DAstProfileControlEvents_CheckPressedEventHandler m_CheckPressedDelegate;
		public _DAstProfileControlEvents_DropDownEventHandler m_DropDownDelegate;
		/// <summary>
		/// Set by IConnectionPoint.Advise in the event provider and passed back to Unadvise to
		/// detach this helper; it is 0 until then.
		/// </summary>
		public int m_dwCookie;

		#region _DAstProfileControlEvents Members

		public void ProfileChanged()
		{
			if (m_ProfileChangedDelegate != null)
				m_ProfileChangedDelegate();
		}

		public void CheckPressed()
		{
			if (m_CheckPressedDelegate != null)
				m_CheckPressedDelegate();
		}

		/// <summary>
		/// The three ints go to the delegate unchanged and in the same order.
		/// </summary>
		public void DropDown(int Left, int Top, int ButtonBottom)
		{
			if (m_DropDownDelegate != null)
				m_DropDownDelegate(Left, Top, ButtonBottom);
		}

		#endregion

		internal _DAstProfileControlEvents_SinkHelper()
		{
			m_dwCookie = 0;
			m_ProfileChangedDelegate = null;
			m_CheckPressedDelegate = null;
			m_DropDownDelegate = null;
		}

	}
}
