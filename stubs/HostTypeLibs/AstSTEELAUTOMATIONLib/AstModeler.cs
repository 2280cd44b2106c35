// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the modeler of an object's
// body (IAstModeler), of which the callers read the extents (the box around the body in world
// coordinates); and astColor, the colour a joint highlights objects with.
using System.Collections.Generic;
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IAstModeler
    {
        Extents GeomExtens { get; }
        bool IsNull { get; }
    }

    public partial class AstModelerClass : IAstModeler
    {
        readonly IEnumerable<double[]> m_corners;

        public AstModelerClass(StraightBeamClass beam) { m_corners = beam.Corners(); }
        public AstModelerClass(PlateClass plate) { m_corners = plate.Corners(); }

        /// <summary>True when the object has no body.</summary>
        public bool IsNull
        {
            get
            {
                foreach (double[] p in m_corners)
                    return false;
                return true;
            }
        }

        public Extents GeomExtens
        {
            get
            {
                ExtentsClass extents = new ExtentsClass();
                foreach (double[] p in m_corners)
                    extents.Add(M.Point(p));
                return extents;
            }
        }
    }

    public partial interface IastColor
    {
        int ColorIndex { get; set; }
        void setRGBColor(int red, int green, int blue);
    }

    public partial interface astColor : IastColor
    {
    }

    public partial class astColorClass : astColor
    {
        public astColorClass(eAstColorMethod method) { Method = method; }

        public eAstColorMethod Method { get; private set; }
        public int ColorIndex { get; set; }
        public int Red { get; private set; }
        public int Green { get; private set; }
        public int Blue { get; private set; }

        public void setRGBColor(int red, int green, int blue)
        {
            Red = red;
            Green = green;
            Blue = blue;
        }
    }
}
