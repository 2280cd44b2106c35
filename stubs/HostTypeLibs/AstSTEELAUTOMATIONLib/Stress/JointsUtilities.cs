// Stand-in for the host's native joints utility library (JointsUtilities9x64.dll), managed side.
// The design modules call the native library (the C shim in stubs/native) with COM interface
// pointers; the shim forwards each call here, where the pointers give back the managed objects.
// This side registers itself when the stand-in assembly loads, as the host loads its library with
// the design modules (a design module cannot call the library without loading this assembly first).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace AstSTEELAUTOMATIONLib
{
    public static partial class JointsUtilities
    {
        private delegate void SortPointsFn(IntPtr points, IntPtr vector);
        private delegate void GaugeLinesDistFn(IntPtr beam, IntPtr gaugeDist, int bLargestDist);
        private delegate void DistPlFromUpperFlFn(IntPtr joint, IntPtr mainBeam, IntPtr secBeam, IntPtr dist);
        private delegate void AutocopeFn(IntPtr isTop, IntPtr isBottom, int connType, IntPtr mainBeam, IntPtr secBeam);

        // Kept alive for the native side.
        private static readonly SortPointsFn s_sortPoints = OnSortPoints;
        private static readonly GaugeLinesDistFn s_gaugeLinesDist = OnGetGaugeLinesDist;
        private static readonly DistPlFromUpperFlFn s_distPlFromUpperFl = OnGetDistPlFromUpperFl;
        private static readonly AutocopeFn s_autocope = OnCheckIfAutocopeIsEnabled;
        private static bool s_registered;

        [DllImport("JointsUtilities9x64.dll")]
        private static extern void JointsUtilities_Register(SortPointsFn sortPoints, GaugeLinesDistFn gaugeLinesDist,
            DistPlFromUpperFlFn distPlFromUpperFl, AutocopeFn autocope);

        [System.Runtime.CompilerServices.ModuleInitializer]
        internal static void RegisterAtLoad()
        {
            Register();
        }

        /// <summary>Hands the four entry points to the native library, once. Where the library is not
        /// deployed next to the assemblies nothing is registered (and nothing can call it).</summary>
        public static void Register()
        {
            if (s_registered)
                return;
            try
            {
                JointsUtilities_Register(s_sortPoints, s_gaugeLinesDist, s_distPlFromUpperFl, s_autocope);
                s_registered = true;
            }
            catch (DllNotFoundException)
            {
            }
        }

        private static object FromPointer(IntPtr unknown)
        {
            return unknown == IntPtr.Zero ? null : Marshal.GetObjectForIUnknown(unknown);
        }

        private static void OnSortPoints(IntPtr points, IntPtr vector)
        {
            SortPoints((IPoint3dArray)FromPointer(Marshal.ReadIntPtr(points)), (IVector3d)FromPointer(vector));
        }

        private static void OnGetGaugeLinesDist(IntPtr beam, IntPtr gaugeDist, int bLargestDist)
        {
            double dist = GetGaugeLinesDist((IBeam)FromPointer(beam), bLargestDist != 0);
            Marshal.Copy(new[] { dist }, 0, gaugeDist, 1);
        }

        private static void OnGetDistPlFromUpperFl(IntPtr joint, IntPtr mainBeam, IntPtr secBeam, IntPtr dist)
        {
            double value = GetDistPlFromUpperFl((IStressModuleJoint)FromPointer(joint),
                (IStraightBeam)FromPointer(mainBeam), (IStraightBeam)FromPointer(secBeam));
            Marshal.Copy(new[] { value }, 0, dist, 1);
        }

        private static void OnCheckIfAutocopeIsEnabled(IntPtr isTop, IntPtr isBottom, int connType, IntPtr mainBeam, IntPtr secBeam)
        {
            bool top, bottom;
            CheckIfAutocopeIsEnabled(connType, (IBeam)FromPointer(mainBeam), (IBeam)FromPointer(secBeam), out top, out bottom);
            Marshal.WriteInt32(isTop, top ? 1 : 0);
            Marshal.WriteInt32(isBottom, bottom ? 1 : 0);
        }

        /// <summary>Orders the points along the vector, the farthest along it first (points level
        /// along it keep their order).</summary>
        public static void SortPoints(IPoint3dArray points, IVector3d vector)
        {
            var list = new List<IPoint3d>();
            for (int i = 0; i < points.Count; i++)
                list.Add(points[i]);
            List<IPoint3d> ordered = list.OrderByDescending(p => p.x * vector.x + p.y * vector.y + p.z * vector.z).ToList();
            points.Clear();
            foreach (IPoint3d p in ordered)
                points.Add(p);
        }

        /// <summary>Distance between the gauge lines of the beam's flange (DSTV values of its section):
        /// the single gauge W1, or the largest gauge the section has.</summary>
        public static double GetGaugeLinesDist(IBeam beam, bool bLargestDist)
        {
            IProfTypeDSTVValues gauges = beam.getProfType().getDSTVValues();
            if (!bLargestDist)
                return gauges.W1;
            return Math.Max(gauges.W1, Math.Max(gauges.W2, gauges.W3));
        }

        /// <summary>Distance from the top of the secondary beam's upper flange down to the top edge of
        /// the end plate the joint created at that beam (negative when the plate stands above it; 0
        /// when the joint has no plate yet).</summary>
        public static double GetDistPlFromUpperFl(IStressModuleJoint joint, IStraightBeam mainBeam, IStraightBeam secBeam)
        {
            double[] end, up;
            NearEnd(secBeam, mainBeam, out end, out up);
            double secTop = Dot(end, up) + secBeam.getProfType().getGeometricalData(eProfCommonData.kProfHeight) / 2.0;

            // The plate of this beam is the created plate nearest its end at the main beam.
            PlateClass plate = null;
            double nearest = double.MaxValue;
            if (joint.CreatedObjects != null)
                foreach (object created in joint.CreatedObjects)
                {
                    PlateClass candidate = created as PlateClass;
                    if (candidate == null)
                        continue;
                    double[] centre = ModelMath.Of(candidate.cs.Origin);
                    double distance = Length(Sub(centre, end));
                    if (distance < nearest)
                    {
                        nearest = distance;
                        plate = candidate;
                    }
                }
            if (plate == null)
                return 0.0;
            double plateTop = double.MinValue;
            foreach (double[] corner in plate.Corners())
                plateTop = Math.Max(plateTop, Dot(corner, up));
            return secTop - plateTop;
        }

        /// <summary>Whether the secondary beam needs a cope at its top and at its bottom to clear the
        /// main beam's flanges: its section reaches past the inner face of a flange of the main beam.</summary>
        public static void CheckIfAutocopeIsEnabled(int connType, IBeam mainBeam, IBeam secBeam, out bool top, out bool bottom)
        {
            const double tolerance = 1e-6;
            ICS3d mainCS = mainBeam.PhysicalCSMid;
            double[] mainOrigin = ModelMath.Of(mainCS.Origin), mainUp = ModelMath.Of(mainCS.ZAxis);
            IProfType mainProf = mainBeam.getProfType();
            double clearHalf = mainProf.getGeometricalData(eProfCommonData.kProfHeight) / 2.0
                - mainProf.getGeometricalData(eProfCommonData.kFlangeThickness);

            double[] end, secUp;
            NearEnd(secBeam, mainBeam, out end, out secUp);
            double secHalf = secBeam.getProfType().getGeometricalData(eProfCommonData.kProfHeight) / 2.0;
            double a = Dot(Sub(end, mainOrigin), mainUp) + secHalf * Dot(secUp, mainUp);
            double b = Dot(Sub(end, mainOrigin), mainUp) - secHalf * Dot(secUp, mainUp);
            top = Math.Max(a, b) > clearHalf + tolerance;
            bottom = Math.Min(a, b) < -clearHalf - tolerance;
        }

        /// <summary>Section centre at the beam's physical end nearer the other beam, and the section's height direction.</summary>
        private static void NearEnd(IBeam beam, IBeam otherBeam, out double[] end, out double[] up)
        {
            ICS3d start = beam.PhysicalCSStart, finish = beam.PhysicalCSEnd, other = otherBeam.PhysicalCSMid;
            double[] otherOrigin = ModelMath.Of(other.Origin), otherAxis = ModelMath.Of(other.XAxis);
            double[] s = ModelMath.Of(start.Origin), e = ModelMath.Of(finish.Origin);
            bool atStart = DistanceToLine(s, otherOrigin, otherAxis) <= DistanceToLine(e, otherOrigin, otherAxis);
            end = atStart ? s : e;
            up = ModelMath.Of((atStart ? start : finish).ZAxis);
        }

        private static double DistanceToLine(double[] p, double[] origin, double[] axis)
        {
            double[] d = Sub(p, origin);
            double along = Dot(d, axis) / Dot(axis, axis);
            return Length(new[] { d[0] - along * axis[0], d[1] - along * axis[1], d[2] - along * axis[2] });
        }

        private static double Dot(double[] a, double[] b) { return a[0] * b[0] + a[1] * b[1] + a[2] * b[2]; }
        private static double[] Sub(double[] a, double[] b) { return new[] { a[0] - b[0], a[1] - b[1], a[2] - b[2] }; }
        private static double Length(double[] a) { return Math.Sqrt(Dot(a, a)); }
    }
}

namespace System.Runtime.CompilerServices
{
    /// <summary>Marks a method the runtime calls when the assembly loads (C# module initializer).</summary>
    [AttributeUsage(AttributeTargets.Method)]
    internal sealed class ModuleInitializerAttribute : Attribute
    {
    }
}
