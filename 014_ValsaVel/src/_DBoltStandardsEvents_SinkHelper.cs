/*
 * Receives all five bolt events from one COM connection point and forwards each to its own
 * delegate field when that field is set. The provider fills only one field per sink, so for a
 * given sink four of the methods return without effect. m_dwCookie keeps the cookie from Advise.
 */
namespace ValsaVel
{
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;

	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class _DBoltStandardsEvents_SinkHelper : _DBoltStandardsEvents
	{
		public _DBoltStandardsEvents_BoltStandardChangedEventHandler m_BoltStandardChangedDelegate = null;

		public _DBoltStandardsEvents_BoltMaterialChangedEventHandler m_BoltMaterialChangedDelegate = null;

		public _DBoltStandardsEvents_BoltSetChangedEventHandler m_BoltSetChangedDelegate = null;

		public _DBoltStandardsEvents_BoltDiameterChangedEventHandler m_BoltDiameterChangedDelegate = null;

		public _DBoltStandardsEvents_BoltChangedEventHandler m_BoltChangedDelegate = null;

		public int m_dwCookie = 0;

		internal _DBoltStandardsEvents_SinkHelper()
		{
		}

		public void BoltStandardChanged()
		{
			if (m_BoltStandardChangedDelegate != null)
			{
				m_BoltStandardChangedDelegate();
				return;
			}
		}

		public void BoltMaterialChanged()
		{
			if (m_BoltMaterialChangedDelegate != null)
			{
				m_BoltMaterialChangedDelegate();
				return;
			}
		}

		public void BoltSetChanged()
		{
			if (m_BoltSetChangedDelegate != null)
			{
				m_BoltSetChangedDelegate();
				return;
			}
		}

		public void BoltDiameterChanged()
		{
			if (m_BoltDiameterChangedDelegate != null)
			{
				m_BoltDiameterChangedDelegate();
				return;
			}
		}

		/// <summary>
		/// Only sinks added through add_BoltChanged have this field set, so only they call a
		/// handler here.
		/// </summary>
		public void BoltChanged()
		{
			if (m_BoltChangedDelegate != null)
			{
				m_BoltChangedDelegate();
				return;
			}
		}
	}
}
