/*
 * Forwards the COM SelChange event, with its material name string, to m_SelChangeDelegate and does
 * nothing when that delegate is null; m_dwCookie holds the provider's Advise cookie for Unadvise.
 */
namespace ValsaVel
{
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;

	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class _DAstMaterialControlEvents_SinkHelper : _DAstMaterialControlEvents
	{
		public _DAstMaterialControlEvents_SelChangeEventHandler m_SelChangeDelegate = null;

		public int m_dwCookie = 0;

		internal _DAstMaterialControlEvents_SinkHelper()
		{
		}

		public void SelChange(string sMaterialName)
		{
			if (m_SelChangeDelegate != null)
			{
				m_SelChangeDelegate(sMaterialName);
				return;
			}
		}
	}
}
