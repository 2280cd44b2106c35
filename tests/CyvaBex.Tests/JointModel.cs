using System;
using System.IO;
using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;

namespace CyvaBex.Tests
{
    /// <summary>
    /// What the host hands a design module: a joint with its input members (sections and grades of the
    /// profile and material databases), the objects its rule created, the joint parameters and the loads
    /// of the simple torsor page (M in kN m, N and V in kN).
    /// </summary>
    class JointModel
    {
        public readonly StressModuleJointClass Joint = new StressModuleJointClass();
        readonly AstObjectsArrClass m_input = new AstObjectsArrClass();
        readonly AstObjectsArrClass m_created = new AstObjectsArrClass();

        // The reports of one test run, removed when the run ends.
        static readonly string s_reports = Path.Combine(Path.GetTempPath(), "cyvabex-" + Path.GetRandomFileName());

        static JointModel()
        {
            EventHandler remove = (s, e) => { if (Directory.Exists(s_reports)) Directory.Delete(s_reports, true); };
            AppDomain.CurrentDomain.DomainUnload += remove;
            AppDomain.CurrentDomain.ProcessExit += remove;
        }

        public JointModel(string jointName)
        {
            DotNetRoots.AstRegistry.registerInstallation();
            Joint.JointName = jointName;
            Joint.OutputFolder = Path.Combine(s_reports, Path.GetRandomFileName());
            Directory.CreateDirectory(Joint.OutputFolder);
            Joint.InputObjects = m_input;
            Joint.CreatedObjects = m_created;
        }

        static Point3d P(double[] c)
        {
            Point3d p = new Point3dClass();
            p.Create(c[0], c[1], c[2]);
            return p;
        }

        /// <summary>An input member from start to end, its web vertical (horizontal members) or along x (columns),
        /// or its section's height along heightAxis where one is given.</summary>
        public StraightBeamClass Beam(string sectionClass, string section, string material, double[] start, double[] end, double[] heightAxis = null)
        {
            CS3d cs = new CS3dClass();
            cs.Origin = P(new[] { 0.0, 0, 0 });
            bool vertical = Math.Abs(end[0] - start[0]) < 1e-9 && Math.Abs(end[1] - start[1]) < 1e-9;
            Vector3d z = new Vector3dClass();
            if (heightAxis != null) z.Create(heightAxis[0], heightAxis[1], heightAxis[2]);
            else if (vertical) z.Create(1, 0, 0); else z.Create(0, 0, 1);
            cs.ZAxis = z;
            StraightBeamClass beam = new StraightBeamClass(sectionClass, section, P(start), P(end), cs);
            beam.Material = material;
            m_input.Add(beam);
            return beam;
        }

        static Vector3d V(double[] c)
        {
            Vector3d v = new Vector3dClass();
            v.Create(c[0], c[1], c[2]);
            return v;
        }

        /// <summary>A plate the joint's rule created, under its role name: centred on origin, its length along
        /// xAxis, its thickness along zAxis.</summary>
        public void CreatedPlate(string role, string material, double length, double width, double thickness,
                                 double[] origin, double[] xAxis, double[] zAxis)
        {
            CS3d cs = new CS3dClass();
            cs.Origin = P(origin);
            cs.XAxis = V(xAxis);
            cs.ZAxis = V(zAxis);
            PlateClass plate = new PlateClass(length, width, thickness, cs);
            plate.Material = material;
            plate.RoleObject = new RoleClass(role);
            m_created.Add(plate);
        }

        public void Param(string key, object value)
        {
            Joint.SetJointParam(value, key);
        }

        /// <summary>The simple torsor case of a secondary member (index 1: SimpleMaxTorsor, 2 and 3 suffixed),
        /// entered on the torsor page with the automatic values off.</summary>
        public void Load(INodeStressAppModule module, int member, double M, double N, double V)
        {
            Joint.SetJointNSAModuleSpecificData(module, 0, "AutomaticValues");
            JointLoadingCases cases = Joint.GetJointNSAModuleLoadingCases(module);
            JointLoadingCase loadingCase = Joint.CreateJointLoadingCase();
            loadingCase.Name = member > 1 ? "SimpleMaxTorsor" + member : "SimpleMaxTorsor";
            JointEfforts efforts = Joint.CreateJointEfforts();
            foreach (double value in new[] { M, N, V })
            {
                JointEffort effort = Joint.CreateJointEffort();
                effort.value = value;
                efforts.Add(effort);
            }
            loadingCase.JointEfforts = efforts;
            cases.Add(loadingCase);
            Joint.SetJointNSAModuleLoadingCases(module, cases);
        }

        /// <summary>Gives the module the joint, runs CheckJoint and returns the status with the short report's text.</summary>
        public eJointStatus Check(INodeStressAppModule module, out string report)
        {
            return Run(module, module.CheckJoint, out report);
        }

        /// <summary>Gives the module the joint, runs PresizeJoint and returns the status with the short report's text.</summary>
        public eJointStatus Presize(INodeStressAppModule module, out string report)
        {
            return Run(module, module.PresizeJoint, out report);
        }

        eJointStatus Run(INodeStressAppModule module, Func<eJointStatus> job, out string report)
        {
            module.Joint = Joint;
            eJointStatus status = job();
            string file = module.GetLastReportFilename(true);
            report = File.Exists(file) ? File.ReadAllText(file) : "";
            return status;
        }
    }
}
