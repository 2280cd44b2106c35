// Stand-in for the host program: the model file. One statement a line, words split at blanks ("..."
// keeps blanks in a word, '#' starts a comment). The beams and plates become the host's model objects
// (AstSTEELAUTOMATIONLib stand-in); the other statements are kept in order for the mode that reads them:
//   beam <name> class=<c> section=<s> [material=<m>] start=x,y,z end=x,y,z [rotation=<degrees>] [role=<r>]
//   bentbeam <name> ... center=x,y,z   (as beam; the system line is the arc about the centre from start to end)
//   plate <name> length=<l> width=<w> thickness=<t> [material=<m>] [origin=x,y,z] [normal=x,y,z] [xaxis=x,y,z] [role=<r>]
//   rule:    pick <answer>   set <property> <value>
//   design:  joint <name>   detailed 1   input <names>   created <names>   param <key> <value>
//            override <key> <value> [<attribute>]   data <key> <value>   load <case> <M> <N> <V>
//            effort <beam> <case> <Fx> <Fz> <My>   beamefforts <beam> <name> <value> [lrfd|asd]
//   dialog:  drawing <path>
//   handler: partial <file>   sysvar <name> <value>   button <id> <caption> [<tooltip>] [<macro>]
//            ribbon   class <guid or full name>   call <member> <arguments>   call <property> [<value>]
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;

namespace AstHost
{
    internal sealed class Model
    {
        /// <summary>A word of a statement; a quoted word is always text.</summary>
        internal struct Word
        {
            public string Text;
            public bool Quoted;
            public override string ToString() { return Text; }
        }

        public readonly Dictionary<string, IAstObject> Objects = new Dictionary<string, IAstObject>(StringComparer.OrdinalIgnoreCase);
        public readonly List<Word[]> Statements = new List<Word[]>();

        public static Model Read(string file)
        {
            Model model = new Model();
            int number = 0;
            foreach (string line in File.ReadAllLines(file))
            {
                number++;
                Word[] words = Split(line);
                if (words.Length == 0)
                    continue;
                try
                {
                    model.Add(words);
                }
                catch (Exception ex)
                {
                    throw new FormatException(file + ":" + number + ": " + ex.Message, ex);
                }
            }
            return model;
        }

        static Word[] Split(string line)
        {
            List<Word> words = new List<Word>();
            System.Text.StringBuilder text = new System.Text.StringBuilder();
            bool inWord = false, quoted = false, inQuotes = false;
            foreach (char c in line + " ")
            {
                if (c == '"')
                {
                    inQuotes = !inQuotes;
                    inWord = quoted = true;
                }
                else if (inQuotes || !char.IsWhiteSpace(c))
                {
                    if (c == '#' && !inWord)
                        break;
                    text.Append(c);
                    inWord = true;
                }
                else if (inWord)
                {
                    words.Add(new Word { Text = text.ToString(), Quoted = quoted });
                    text.Length = 0;
                    inWord = quoted = false;
                }
            }
            if (inWord)
                words.Add(new Word { Text = text.ToString(), Quoted = quoted });
            return words.ToArray();
        }

        void Add(Word[] words)
        {
            string keyword = words[0].Text.ToLowerInvariant();
            if (keyword == "beam" || keyword == "bentbeam" || keyword == "plate")
            {
                Dictionary<string, string> named = Named(words, 2);
                EqualPartObjectClass part = keyword == "plate" ? Plate(named) : (EqualPartObjectClass)Beam(named, keyword == "bentbeam");
                string value;
                if (named.TryGetValue("material", out value)) part.Material = value;
                if (named.TryGetValue("role", out value)) part.RoleObject = new RoleClass(value);
                Objects[words[1].Text] = part;
            }
            else
                Statements.Add(words);
        }

        static Dictionary<string, string> Named(Word[] words, int from)
        {
            Dictionary<string, string> named = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            for (int i = from; i < words.Length; i++)
            {
                int eq = words[i].Text.IndexOf('=');
                if (eq <= 0)
                    throw new FormatException("key=value expected: " + words[i].Text);
                named[words[i].Text.Substring(0, eq)] = words[i].Text.Substring(eq + 1);
            }
            return named;
        }

        static string Need(Dictionary<string, string> named, string key)
        {
            string value;
            if (!named.TryGetValue(key, out value))
                throw new FormatException(key + "= missing");
            return value;
        }

        /// <summary>A beam from start to end; the section's height axis is the vertical plane's normal
        /// to the beam axis, turned by the rotation (degrees) about the axis. A bent beam's axis is the
        /// chord from start to end.</summary>
        static StraightBeamClass Beam(Dictionary<string, string> named, bool bent)
        {
            double[] s = Vec(Need(named, "start")), e = Vec(Need(named, "end"));
            double[] x = Unit(Sub(e, s));
            double[] z = Sub(new[] { 0.0, 0.0, 1.0 }, Mul(x, x[2]));
            if (Length(z) < 1e-9)
                z = Cross(Math.Abs(x[2]) < 0.9 ? new[] { 0.0, 0.0, 1.0 } : new[] { 1.0, 0.0, 0.0 }, x);
            z = Unit(z);
            double[] y = Cross(z, x);
            string rotation;
            double r = named.TryGetValue("rotation", out rotation) ? Number(rotation) * Math.PI / 180.0 : 0.0;
            z = Sub(Mul(z, Math.Cos(r)), Mul(y, Math.Sin(r)));
            if (bent)
                return new BentBeamClass(Need(named, "class"), Need(named, "section"), Point(s), Point(e), Point(Vec(Need(named, "center"))), CS(s, x, Cross(z, x), z));
            return new StraightBeamClass(Need(named, "class"), Need(named, "section"), Point(s), Point(e), CS(s, x, Cross(z, x), z));
        }

        /// <summary>A rectangular plate centred on its origin in the plane of its x and z axes' normal.</summary>
        static PlateClass Plate(Dictionary<string, string> named)
        {
            string value;
            double[] z = named.TryGetValue("normal", out value) ? Unit(Vec(value)) : new[] { 0.0, 0.0, 1.0 };
            double[] x = named.TryGetValue("xaxis", out value) ? Vec(value) : (Math.Abs(z[0]) < 0.9 ? new[] { 1.0, 0.0, 0.0 } : new[] { 0.0, 1.0, 0.0 });
            x = Unit(Sub(x, Mul(z, Dot(x, z))));
            double[] origin = named.TryGetValue("origin", out value) ? Vec(value) : new double[3];
            return new PlateClass(Number(Need(named, "length")), Number(Need(named, "width")), Number(Need(named, "thickness")),
                CS(origin, x, Cross(z, x), z));
        }

        /// <summary>The model object of that name.</summary>
        public IAstObject Object(string name)
        {
            IAstObject obj;
            if (!Objects.TryGetValue(name, out obj))
                throw new FormatException("no beam or plate named " + name);
            return obj;
        }

        /// <summary>The statements of a keyword, in file order.</summary>
        public IEnumerable<Word[]> All(string keyword)
        {
            foreach (Word[] words in Statements)
                if (string.Equals(words[0].Text, keyword, StringComparison.OrdinalIgnoreCase))
                    yield return words;
        }

        /// <summary>The first word after a keyword (null when the model has no such statement).</summary>
        public string First(string keyword)
        {
            foreach (Word[] words in All(keyword))
                return words.Length > 1 ? words[1].Text : "";
            return null;
        }

        /// <summary>A value as the host would store it: a whole number as int, another number as double,
        /// true/false as bool, anything else (or anything quoted) as text.</summary>
        public static object Value(Word word)
        {
            int i;
            double d;
            if (word.Quoted)
                return word.Text;
            if (int.TryParse(word.Text, NumberStyles.Integer, CultureInfo.InvariantCulture, out i))
                return i;
            if (double.TryParse(word.Text, NumberStyles.Float, CultureInfo.InvariantCulture, out d))
                return d;
            bool b;
            if (bool.TryParse(word.Text, out b))
                return b;
            return word.Text;
        }

        /// <summary>An answer to a selection prompt: cancel/abort/error, a point x,y,z, an object name,
        /// an object picked at a point (name@x,y,z), or several objects (name,name,...).</summary>
        public object Answer(string text)
        {
            switch (text.ToLowerInvariant())
            {
                case "cancel": return eUIErrorCodes.SelectionCancel;
                case "abort": return eUIErrorCodes.InputAbort;
                case "error": return eUIErrorCodes.InputError;
            }
            int at = text.IndexOf('@');
            if (at > 0)
                return new AstUIPick(Object(text.Substring(0, at)), Point(Vec(text.Substring(at + 1))));
            double d;
            if (double.TryParse(text.Split(',')[0], NumberStyles.Float, CultureInfo.InvariantCulture, out d))
                return Point(Vec(text));
            if (text.IndexOf(',') < 0)
                return Object(text);
            AstObjectsArrClass picked = new AstObjectsArrClass();
            foreach (string name in text.Split(','))
                picked.Add(Object(name));
            return picked;
        }

        internal static double Number(string text)
        {
            return double.Parse(text, NumberStyles.Float, CultureInfo.InvariantCulture);
        }

        static double[] Vec(string text)
        {
            string[] parts = text.Split(',');
            if (parts.Length != 3)
                throw new FormatException("x,y,z expected: " + text);
            return new[] { Number(parts[0]), Number(parts[1]), Number(parts[2]) };
        }

        static double[] Sub(double[] a, double[] b) { return new[] { a[0] - b[0], a[1] - b[1], a[2] - b[2] }; }
        static double[] Mul(double[] a, double f) { return new[] { a[0] * f, a[1] * f, a[2] * f }; }
        static double Dot(double[] a, double[] b) { return a[0] * b[0] + a[1] * b[1] + a[2] * b[2]; }
        static double Length(double[] a) { return Math.Sqrt(Dot(a, a)); }
        static double[] Unit(double[] a) { return Mul(a, 1.0 / Length(a)); }
        static double[] Cross(double[] a, double[] b)
        {
            return new[] { a[1] * b[2] - a[2] * b[1], a[2] * b[0] - a[0] * b[2], a[0] * b[1] - a[1] * b[0] };
        }

        static Point3d Point(double[] p)
        {
            Point3d point = new Point3dClass();
            point.Create(p[0], p[1], p[2]);
            return point;
        }

        static IVector3d Vector(double[] v)
        {
            Vector3d vector = new Vector3dClass();
            vector.Create(v[0], v[1], v[2]);
            return vector;
        }

        static CS3d CS(double[] origin, double[] x, double[] y, double[] z)
        {
            CS3d cs = new CS3dClass();
            cs.Origin = Point(origin);
            cs.XAxis = Vector(x);
            cs.YAxis = Vector(y);
            cs.ZAxis = Vector(z);
            return cs;
        }
    }
}
