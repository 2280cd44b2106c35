// Stand-in for the host's DotNetRoots library: Ole32, the Running Object Table through which a child
// program finds the running host. The table is a folder, RunningObjectTable in the temporary folder:
// the host registers itself by creating a file named after its moniker's display name (Register does
// that for a process of ours). Binding to such an entry gives a HostApplicationClass that writes what
// it is handed into "<entry>.upd" for the host to read.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices.ComTypes;

namespace DotNetRoots
{
    public static partial class Ole32
    {
        public static IRunningObjectTable GetRunningObjectTable(int reserved)
        {
            return new FolderRunningObjectTable();
        }

        public static IBindCtx CreateBindCtx(int reserved)
        {
            return new PlainBindCtx();
        }

        /// <summary>The folder holding the table's entries.</summary>
        public static string RunningObjectTableFolder
        {
            get { return Path.Combine(Path.GetTempPath(), "RunningObjectTable"); }
        }

        /// <summary>The entry file of a display name (characters a file name cannot hold become '_').</summary>
        public static string GetEntryPath(string displayName)
        {
            foreach (char c in Path.GetInvalidFileNameChars())
                displayName = displayName.Replace(c, '_');
            return Path.Combine(RunningObjectTableFolder, displayName);
        }

        /// <summary>A moniker known by its display name only.</summary>
        public sealed class ItemMoniker : IMoniker
        {
            private readonly string m_displayName;
            public ItemMoniker(string displayName) { m_displayName = displayName; }
            public void GetDisplayName(IBindCtx pbc, IMoniker pmkToLeft, out string ppszDisplayName) { ppszDisplayName = m_displayName; }
            public int IsEqual(IMoniker pmkOtherMoniker)
            {
                ItemMoniker other = pmkOtherMoniker as ItemMoniker;
                return other != null && other.m_displayName == m_displayName ? 0 : 1;
            }
            public void Hash(out int pdwHash) { pdwHash = m_displayName.GetHashCode(); }
            public void GetClassID(out Guid pClassID) { pClassID = Guid.Empty; }
            public int IsDirty() { return 1; }
            public void Load(IStream pStm) { throw new NotSupportedException(); }
            public void Save(IStream pStm, bool fClearDirty) { throw new NotSupportedException(); }
            public void GetSizeMax(out long pcbSize) { throw new NotSupportedException(); }
            public void BindToObject(IBindCtx pbc, IMoniker pmkToLeft, ref Guid riidResult, out object ppvResult) { throw new NotSupportedException(); }
            public void BindToStorage(IBindCtx pbc, IMoniker pmkToLeft, ref Guid riid, out object ppvObj) { throw new NotSupportedException(); }
            public void Reduce(IBindCtx pbc, int dwReduceHowFar, ref IMoniker ppmkToLeft, out IMoniker ppmkReduced) { throw new NotSupportedException(); }
            public void ComposeWith(IMoniker pmkRight, bool fOnlyIfNotGeneric, out IMoniker ppmkComposite) { throw new NotSupportedException(); }
            public void Enum(bool fForward, out IEnumMoniker ppenumMoniker) { throw new NotSupportedException(); }
            public int IsRunning(IBindCtx pbc, IMoniker pmkToLeft, IMoniker pmkNewlyRunning) { return File.Exists(GetEntryPath(m_displayName)) ? 0 : 1; }
            public void GetTimeOfLastChange(IBindCtx pbc, IMoniker pmkToLeft, out FILETIME pFileTime) { throw new NotSupportedException(); }
            public void Inverse(out IMoniker ppmk) { throw new NotSupportedException(); }
            public void CommonPrefixWith(IMoniker pmkOther, out IMoniker ppmkPrefix) { throw new NotSupportedException(); }
            public void RelativePathTo(IMoniker pmkOther, out IMoniker ppmkRelPath) { throw new NotSupportedException(); }
            public void ParseDisplayName(IBindCtx pbc, IMoniker pmkToLeft, string pszDisplayName, out int pchEaten, out IMoniker ppmkOut) { throw new NotSupportedException(); }
            public int IsSystemMoniker(out int pdwMksys) { pdwMksys = 0; return 1; }
        }

        private sealed class FolderRunningObjectTable : IRunningObjectTable
        {
            /// <summary>
            /// grfFlags and punkObject are ignored here: only the display name is stored and the
            /// cookie is its hash, whereas the system table keeps a reference to the registered
            /// object and hands out a cookie for each registration.
            /// </summary>
            public int Register(int grfFlags, object punkObject, IMoniker pmkObjectName)
            {
                string name;
                pmkObjectName.GetDisplayName(null, null, out name);
                Directory.CreateDirectory(RunningObjectTableFolder);
                File.WriteAllText(GetEntryPath(name), name);
                return name.GetHashCode();
            }

            public void Revoke(int dwRegister)
            {
                foreach (string file in EntryFiles())
                    if (File.ReadAllText(file).GetHashCode() == dwRegister)
                        File.Delete(file);
            }

            public int IsRunning(IMoniker pmkObjectName)
            {
                return pmkObjectName.IsRunning(null, null, null);
            }

            /// <summary>
            /// The system table returns the object that was registered; this gives a new
            /// HostApplicationClass that writes to the entry's ".upd" file.
            /// </summary>
            public int GetObject(IMoniker pmkObjectName, out object ppunkObject)
            {
                string name;
                pmkObjectName.GetDisplayName(null, null, out name);
                ppunkObject = File.Exists(GetEntryPath(name)) ? new AstSTEELAUTOMATIONLib.HostApplicationClass(GetEntryPath(name) + ".upd") : null;
                return ppunkObject == null ? 1 : 0;
            }

            /// <summary>
            /// Records nothing, unlike the system table, which keeps the time for
            /// GetTimeOfLastChange.
            /// </summary>
            public void NoteChangeTime(int dwRegister, ref FILETIME pfiletime) { }
            public int GetTimeOfLastChange(IMoniker pmkObjectName, out FILETIME pfiletime) { pfiletime = new FILETIME(); return 1; }

            public void EnumRunning(out IEnumMoniker ppenumMoniker)
            {
                List<IMoniker> monikers = new List<IMoniker>();
                foreach (string file in EntryFiles())
                    monikers.Add(new ItemMoniker(File.ReadAllText(file)));
                ppenumMoniker = new MonikerEnumerator(monikers);
            }

            private static IEnumerable<string> EntryFiles()
            {
                if (!Directory.Exists(RunningObjectTableFolder))
                    return new string[0];
                List<string> files = new List<string>();
                foreach (string file in Directory.GetFiles(RunningObjectTableFolder))
                    if (!file.EndsWith(".upd"))
                        files.Add(file);
                return files;
            }
        }

        private sealed class MonikerEnumerator : IEnumMoniker
        {
            private readonly List<IMoniker> m_monikers;
            private int m_next;
            public MonikerEnumerator(List<IMoniker> monikers) { m_monikers = monikers; }
            /// <summary>
            /// pceltFetched is never written here, unlike the COM enumerator contract, where a
            /// non-null pointer receives the number of monikers fetched.
            /// </summary>
            public int Next(int celt, IMoniker[] rgelt, IntPtr pceltFetched)
            {
                int fetched = 0;
                while (fetched < celt && m_next < m_monikers.Count)
                    rgelt[fetched++] = m_monikers[m_next++];
                return fetched == celt ? 0 : 1;
            }
            public int Skip(int celt) { m_next += celt; return m_next <= m_monikers.Count ? 0 : 1; }
            public void Reset() { m_next = 0; }
            public void Clone(out IEnumMoniker ppenum) { ppenum = new MonikerEnumerator(m_monikers) { m_next = m_next }; }
        }

        private sealed class PlainBindCtx : IBindCtx
        {
            public void RegisterObjectBound(object punk) { }
            public void RevokeObjectBound(object punk) { }
            public void ReleaseBoundObjects() { }
            public void SetBindOptions(ref BIND_OPTS pbindopts) { }
            public void GetBindOptions(ref BIND_OPTS pbindopts) { }
            public void GetRunningObjectTable(out IRunningObjectTable pprot) { pprot = new FolderRunningObjectTable(); }
            /// <summary>
            /// Parameters are dropped and GetObjectParam gives null, unlike a system bind context,
            /// which keeps objects under their keys.
            /// </summary>
            public void RegisterObjectParam(string pszKey, object punk) { }
            public void GetObjectParam(string pszKey, out object ppunk) { ppunk = null; }
            public void EnumObjectParam(out IEnumString ppenum) { throw new NotSupportedException(); }
            public int RevokeObjectParam(string pszKey) { return 1; }
        }
    }
}
