// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib), stress area's part of the
// section (IProfType): its outline in the section plane, its gauge (draft) lines and its DSTV gauge
// distances, as the design modules compute section properties and bolt positions from them.
// Section plane: x across the section (width), y along its height, origin at the section centre.
using System;
using System.Collections.Generic;
using DSCGEOMCOMLib;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IProfType
    {
        AugPolygon3d getOuterAugPolygon(bool countFillets = true, double arcLength = 0.0, bool mergeColinear = false, bool countBoltHoles = false);
        Point3dArray getDraftLines();
        IProfTypeDSTVValues getDSTVValues();
    }

    /// <summary>Gauge distances of a section (DSTV): W1 the gauge of single bolt lines, W2 and W3 of
    /// double lines (W3 on the second leg of an angle).</summary>
    public partial interface IProfTypeDSTVValues
    {
        double W1 { get; }
        double W2 { get; }
        double W3 { get; }
    }

    public partial class ProfTypeDSTVValuesClass : IProfTypeDSTVValues
    {
        public double W1 { get; set; }
        public double W2 { get; set; }
        public double W3 { get; set; }
    }

    public partial class HostProfType
    {
        private enum Shape { I, Channel, Angle, Rectangle, Circle }

        private Shape SectionShape
        {
            get
            {
                string c = m_class.ToUpperInvariant();
                if (c == "CHS")
                    return Shape.Circle;
                if (c == "SHS" || c == "RHS")
                    return Shape.Rectangle;
                if (c == "L" || c == "LU")
                    return Shape.Angle;
                if (c.StartsWith("U") || c == "CR_C")
                    return Shape.Channel;
                return getGeometricalData(eProfCommonData.kWebThickness) > 0 && getGeometricalData(eProfCommonData.kFlangeThickness) > 0
                    ? Shape.I : Shape.Rectangle;
            }
        }

        internal bool IsAngle { get { return SectionShape == Shape.Angle; } }
        internal bool IsChannel { get { return SectionShape == Shape.Channel; } }

        /// <summary>The outer contour of the section; with countFillets the root fillets of I sections
        /// are followed by short chords.</summary>
        public AugPolygon3d getOuterAugPolygon(bool countFillets = true, double arcLength = 0.0, bool mergeColinear = false, bool countBoltHoles = false)
        {
            double h = getGeometricalData(eProfCommonData.kProfHeight), b = getGeometricalData(eProfCommonData.kWidth);
            double tw = getGeometricalData(eProfCommonData.kWebThickness), tf = getGeometricalData(eProfCommonData.kFlangeThickness);
            double r = countFillets ? getGeometricalData(eProfCommonData.kRootRadius) : 0.0;
            double x = b / 2.0, y = h / 2.0;
            var pts = new List<double[]>();
            switch (SectionShape)
            {
                case Shape.I:
                    // Counter-clockwise from the bottom left; the four root corners get their fillets.
                    pts.Add(new[] { -x, -y });
                    pts.Add(new[] { x, -y });
                    pts.Add(new[] { x, -y + tf });
                    Corner(pts, tw / 2.0, -y + tf, r, +1, +1);
                    Corner(pts, tw / 2.0, y - tf, r, +1, -1);
                    pts.Add(new[] { x, y - tf });
                    pts.Add(new[] { x, y });
                    pts.Add(new[] { -x, y });
                    pts.Add(new[] { -x, y - tf });
                    Corner(pts, -tw / 2.0, y - tf, r, -1, -1);
                    Corner(pts, -tw / 2.0, -y + tf, r, -1, +1);
                    pts.Add(new[] { -x, -y + tf });
                    break;
                case Shape.Channel:
                    // Web on the left (-x), flanges to the right.
                    pts.Add(new[] { -x, -y });
                    pts.Add(new[] { x, -y });
                    pts.Add(new[] { x, -y + tf });
                    pts.Add(new[] { -x + tw, -y + tf });
                    pts.Add(new[] { -x + tw, y - tf });
                    pts.Add(new[] { x, y - tf });
                    pts.Add(new[] { x, y });
                    pts.Add(new[] { -x, y });
                    break;
                case Shape.Angle:
                    // Heel at -x, the bottom (the beam's lower right, where a channel's web stands):
                    // the leg of length h up, the leg of length b across.
                    pts.Add(new[] { -x, -y });
                    pts.Add(new[] { x, -y });
                    pts.Add(new[] { x, -y + tf });
                    pts.Add(new[] { -x + tf, -y + tf });
                    pts.Add(new[] { -x + tf, y });
                    pts.Add(new[] { -x, y });
                    break;
                case Shape.Circle:
                    for (int i = 0; i < 72; i++)
                    {
                        double a = 2.0 * Math.PI * i / 72;
                        pts.Add(new[] { y * Math.Cos(a), y * Math.Sin(a) });
                    }
                    break;
                default:
                    pts.Add(new[] { -x, -y });
                    pts.Add(new[] { x, -y });
                    pts.Add(new[] { x, y });
                    pts.Add(new[] { -x, y });
                    break;
            }
            AugPolygon3d polygon = new AugPolygon3dClass();
            foreach (double[] p in pts)
                polygon.AppendVertex(ModelMath.Point(new[] { p[0], p[1], 0.0 }));
            return polygon;
        }

        // The concave corner at the web face (wx, fy) with a fillet of radius r, walked from the flange
        // to the web (sx: side of the web, sy: +1 bottom flange, -1 top flange), in counter-clockwise order.
        private static void Corner(List<double[]> pts, double wx, double fy, double r, int sx, int sy)
        {
            if (r <= 0.0)
            {
                pts.Add(new[] { wx, fy });
                return;
            }
            double cx = wx + sx * r, cy = fy + sy * r;
            const int steps = 8;
            bool toWeb = sx * sy > 0;
            for (int i = 0; i <= steps; i++)
            {
                double a = Math.PI / 2.0 * (toWeb ? i : steps - i) / steps;
                // a = 0 on the flange face, pi/2 on the web face.
                pts.Add(new[] { cx - sx * r * Math.Sin(a), cy - sy * r * Math.Cos(a) });
            }
        }

        /// <summary>Points of the section's gauge lines (bolt lines along the member) in the section plane.</summary>
        public Point3dArray getDraftLines()
        {
            Point3dArray lines = new Point3dArrayClass();
            IProfTypeDSTVValues gauges = getDSTVValues();
            double x = getGeometricalData(eProfCommonData.kWidth) / 2.0, y = getGeometricalData(eProfCommonData.kProfHeight) / 2.0;
            switch (SectionShape)
            {
                case Shape.I:
                    if (gauges.W1 > 0)
                        foreach (double sy in new[] { y, -y })
                            foreach (double sx in new[] { -gauges.W1 / 2.0, gauges.W1 / 2.0 })
                                lines.Add(ModelMath.Point(new[] { sx, sy, 0.0 }));
                    break;
                case Shape.Channel:
                    if (gauges.W1 > 0)
                        foreach (double sy in new[] { y, -y })
                            lines.Add(ModelMath.Point(new[] { -x + gauges.W1, sy, 0.0 }));
                    break;
                case Shape.Angle:
                    if (gauges.W1 > 0)
                        lines.Add(ModelMath.Point(new[] { -x, -y + gauges.W1, 0.0 }));
                    if (gauges.W3 > 0)
                        lines.Add(ModelMath.Point(new[] { -x + gauges.W3, -y, 0.0 }));
                    break;
            }
            return lines;
        }

        /// <summary>The DSTV gauge distances from the profile catalogue.</summary>
        public IProfTypeDSTVValues getDSTVValues()
        {
            DSCPROFILESACCESSCOMLib.ProfType catalogue = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
            catalogue.createProfType(m_class, m_section);
            DSCPROFILESACCESSCOMLib.IProfTypeDSTVValues values = catalogue.getDSTVValues();
            return new ProfTypeDSTVValuesClass { W1 = values.W1, W2 = values.W2, W3 = values.W3 };
        }
    }
}
