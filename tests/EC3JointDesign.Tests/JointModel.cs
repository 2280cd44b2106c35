using System;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;

namespace EC3JointDesign.Tests
{
    /// <summary>
    /// What the host hands a design module: a joint with its input beams (real sections and grades), the
    /// objects its rule created, the joint parameters and the loads of the simple torsor page.
    /// </summary>
    class JointModel
    {
        public readonly StressModuleJointClass Joint = new StressModuleJointClass();
        readonly AstObjectsArrClass m_input = new AstObjectsArrClass();
        readonly AstObjectsArrClass m_created = new AstObjectsArrClass();

        public JointModel(string jointName)
        {
            DotNetRoots.AstRegistry.registerInstallation();
            Joint.JointName = jointName;
            Joint.OutputFolder = Path.Combine(Path.GetTempPath(), "ec3-" + Path.GetRandomFileName());
            Directory.CreateDirectory(Joint.OutputFolder);
            Joint.InputObjects = m_input;
            Joint.CreatedObjects = m_created;
        }

        static Point3d P(double x, double y, double z)
        {
            Point3d p = new Point3dClass();
            p.Create(x, y, z);
            return p;
        }

        /// <summary>An input beam from start to end, its section's height along z (along x for vertical beams).</summary>
        public StraightBeamClass Beam(string sectionClass, string section, string material, double[] start, double[] end)
        {
            CS3d cs = new CS3dClass();
            cs.Origin = P(0, 0, 0);
            bool vertical = Math.Abs(end[0] - start[0]) < 1e-9 && Math.Abs(end[1] - start[1]) < 1e-9;
            Vector3d z = new Vector3dClass();
            if (vertical) z.Create(1, 0, 0); else z.Create(0, 0, 1);
            cs.ZAxis = z;
            StraightBeamClass beam = new StraightBeamClass(sectionClass, section, P(start[0], start[1], start[2]), P(end[0], end[1], end[2]), cs);
            beam.Material = material;
            m_input.Add(beam);
            return beam;
        }

        /// <summary>A plate the joint's rule created, under its role name.</summary>
        public void CreatedPlate(string role, string material, double thickness)
        {
            CS3d cs = new CS3dClass();
            cs.Origin = P(0, 0, 0);
            PlateClass plate = new PlateClass(200, 100, thickness, cs);
            plate.Material = material;
            plate.RoleObject = new RoleClass(role);
            m_created.Add(plate);
        }

        public void Param(string key, object value)
        {
            Joint.SetJointParam(value, key);
        }

        /// <summary>The simple torsor of the module: M (kN m), N and V (kN), as the torsor page stores it.</summary>
        public void Load(INodeStressAppModule module, string caseName, double M, double N, double V)
        {
            JointLoadingCases cases = Joint.GetJointNSAModuleLoadingCases(module);
            JointLoadingCase loadingCase = Joint.CreateJointLoadingCase();
            loadingCase.Name = caseName;
            JointEfforts efforts = Joint.CreateJointEfforts();
            foreach (var value in new[] { new { n = "M", v = M }, new { n = "N", v = N }, new { n = "V", v = V } })
            {
                JointEffort effort = Joint.CreateJointEffort();
                effort.Name = value.n;
                effort.value = value.v;
                efforts.Add(effort);
            }
            loadingCase.JointEfforts = efforts;
            cases.Add(loadingCase);
            Joint.SetJointNSAModuleLoadingCases(module, cases);
        }

        /// <summary>The number the pattern's first group captures in a report.</summary>
        public static double Value(string report, string pattern)
        {
            Match match = Regex.Match(report, pattern);
            Xunit.Assert.True(match.Success, pattern + " not in the report");
            return double.Parse(match.Groups[1].Value, CultureInfo.InvariantCulture);
        }

        /// <summary>Gives the module the joint, runs CheckJoint and returns the status with the short report's text.</summary>
        public eJointStatus Check(INodeStressAppModule module, out string report)
        {
            module.Joint = Joint;
            eJointStatus status = module.CheckJoint();
            report = File.ReadAllText(module.GetLastReportFilename(true));
            return status;
        }
    }
}
