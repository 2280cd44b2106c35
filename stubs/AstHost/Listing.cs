// Stand-in for the host program: how it lists the objects of a joint (kind, id, role, section, material,
// key points; what bolts, welds and features belong to).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;

namespace AstHost
{
    internal static class Listing
    {
        public static string N(double value)
        {
            return Math.Round(value, 2).ToString("0.##", CultureInfo.InvariantCulture);
        }

        static string P(IPoint3d p) { return "(" + N(p.x) + ", " + N(p.y) + ", " + N(p.z) + ")"; }
        static string V(IVector3d v) { return "(" + N(v.x) + ", " + N(v.y) + ", " + N(v.z) + ")"; }

        static string Ids(IEnumerable<IAstObject> objects)
        {
            List<string> ids = new List<string>();
            foreach (IAstObject obj in objects)
                ids.Add("#" + obj.Id);
            return string.Join(" ", ids.ToArray());
        }

        /// <summary>One line for an object.</summary>
        public static string Describe(IAstObject obj)
        {
            StringBuilder line = new StringBuilder();
            AstObjectClass o = obj as AstObjectClass;
            line.Append(o != null ? o.KindName : obj.GetType().Name).Append(" #").Append(obj.Id);
            if (obj.RoleObject != null)
                line.Append(" role ").Append(obj.RoleObject.Name);
            IEqualPartObject part = obj as IEqualPartObject;
            if (obj is StraightBeamClass)
            {
                StraightBeamClass b = (StraightBeamClass)obj;
                line.Append(" section ").Append(b.SectionClass).Append(' ').Append(b.SectionName)
                    .Append(" start ").Append(P(b.StartPoint)).Append(" end ").Append(P(b.EndPoint))
                    .Append(" rotation ").Append(N(b.Rotation * 180.0 / Math.PI));
            }
            else if (obj is PlateClass)
            {
                PlateClass p = (PlateClass)obj;
                line.Append(' ').Append(N(p.Length)).Append(" x ").Append(N(p.Width)).Append(" x ").Append(N(p.Thickness))
                    .Append(" origin ").Append(P(p.cs.Origin)).Append(" normal ").Append(V(p.cs.ZAxis));
            }
            else if (obj is BoltClass)
            {
                BoltClass b = (BoltClass)obj;
                line.Append(' ').Append(b.NumberOfBolts).Append(" x M").Append(N(b.Diameter)).Append(' ').Append(b.Grade)
                    .Append(' ').Append(b.BoltType).Append(" at ").Append(P(b.cs.Origin)).Append(" axis ").Append(V(b.Normal))
                    .Append(" joins ").Append(Ids(b.ConnectedParts));
            }
            else if (obj is WeldClass)
            {
                WeldClass w = (WeldClass)obj;
                line.Append(" a").Append(N(w.GetWeldSize(eWeldSeam.kFirstSeam))).Append(" at ").Append(P(w.Point))
                    .Append(" joins ").Append(Ids(w.ConnectedParts));
            }
            else if (obj is HoleClass)
            {
                HoleClass h = (HoleClass)obj;
                line.Append(' ').Append(h.Count).Append(" x d").Append(N(h.Diameter)).Append(' ').Append(h.HoleType)
                    .Append(" on #").Append(h.Owner.Id);
            }
            else if (obj is FeatureClass)
            {
                FeatureClass f = (FeatureClass)obj;
                line.Append(" on #").Append(f.Owner.Id).Append(' ').Append(f.BeamEnd);
            }
            else if (obj is SpecialPartClass)
            {
                SpecialPartClass s = (SpecialPartClass)obj;
                line.Append(' ').Append(s.BlockName).Append(" scale ").Append(N(s.Scale)).Append(" at ").Append(P(s.cs.Origin));
            }
            else if (obj is StructuralBoxClass)
            {
                StructuralBoxClass s = (StructuralBoxClass)obj;
                line.Append(' ').Append(N(s.Length)).Append(" x ").Append(N(s.Width)).Append(" x ").Append(N(s.Height))
                    .Append(" corners ").Append(P(s.GetNumberedVertex(0))).Append(' ').Append(P(s.GetNumberedVertex(2)));
            }
            if (part != null && part.Material.Length > 0)
                line.Append(" material ").Append(part.Material);
            return line.ToString();
        }

        /// <summary>Every object the joint's rule created in its last build, in order.</summary>
        public static string Construction(JointClass joint)
        {
            StringBuilder text = new StringBuilder();
            foreach (AstObjectClass obj in joint.Construction)
                text.Append("  ").Append(Describe(obj)).AppendLine();
            return text.ToString();
        }
    }
}
