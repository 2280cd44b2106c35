// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib), stress area's part of the
// welds: whether a weld combines two seams, as the design modules count seams with it.
namespace AstSTEELAUTOMATIONLib
{
    public partial interface IWeld
    {
        int IsCombiWelding();
    }

    public partial class WeldClass
    {
        /// <summary>The index of the second seam when both seams carry a weld, else -1.</summary>
        public int IsCombiWelding()
        {
            return GetWeldType(eWeldSeam.kFirstSeam) != eWeldType.kWeldTypeNone && GetWeldType(eWeldSeam.kSecondSeam) != eWeldType.kWeldTypeNone
                ? (int)eWeldSeam.kSecondSeam : -1;
        }
    }
}
