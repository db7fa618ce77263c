/*
 * Works out which update executables bring an installed version up to date, reading candidate
 * names from a local folder or from an HTTP directory listing. Each name is matched by a
 * case-insensitive regex built from the search version without its service pack, then parsed into
 * a FlexVersion. FindUpdates chains three stages (latest service pack, then patches, then latest
 * hotfix), and each stage's result raises the version the next stage searches from. Instances pair
 * a path with a parsed version: equality goes by path ignoring case, while ordering goes only by
 * version.
 */
using System;
using System.Collections.Generic;
using System.IO;

using GBasicCS;
using System.Text.RegularExpressions;
using System.Net;

namespace GUICheckUpdate
{
    /// <summary>
    /// represents .exe-update file from disk or HTTP
    /// </summary>
    public class FlexUpdate:IComparable<FlexUpdate>, IComparable
    {
        /// <summary>
        /// Set once by the private constructor and never changed, so an instance's version always
        /// matches the filename it was parsed from.
        /// </summary>
        private string _filename;
        private FlexVersion _version;

        //for internal use only
        private FlexUpdate(string filename, FlexVersion version)
        {
            _filename=filename;
            _version=version;
        }

        public string Path
        {
            get { return _filename; }
        }
        public FlexVersion Version
        {
            get { return _version; }
        }

        public override string ToString()
        {
            return _filename;
        }

        public override bool Equals(object obj)
        {
            FlexUpdate fu = obj as FlexUpdate;
            if (fu == null) return false;
            return Equals(fu);
        }

        /// <summary>
        /// Compares paths with OrdinalIgnoreCase, so a local path and a URL naming the same file
        /// are still different updates.
        /// </summary>
        public bool Equals(FlexUpdate upd)
        {
            return _filename.Equals(upd._filename, StringComparison.OrdinalIgnoreCase);
        }

        public override int GetHashCode()
        {
            return ToString().GetHashCode();
        }

        /// <summary>
        /// Null or any non-FlexUpdate object sorts below this instance, because a positive result
        /// means this one is greater.
        /// </summary>
        public int CompareTo(object obj)
        {
            FlexUpdate fu=obj as FlexUpdate;
            if (fu == null) return 1;
            return CompareTo(fu);
        }

        /// <summary>
        /// Orders by version alone; Array.Sort in FindPatches relies on this to arrange patches by
        /// version.
        /// </summary>
        public int CompareTo(FlexUpdate upd)
        {
            return this.Version.CompareTo(upd.Version);
        }


        #region Find Updates

        /// <summary>
        /// Returns null, after a trace warning, when the folder does not exist; otherwise every
        /// file matching Flexible-*.exe goes to the array overload for filtering.
        /// </summary>
        public static FlexUpdate[] FindUpdates(string path, FlexVersion searchFrom)
        {

            if (!Directory.Exists(path))
            {
                Program.Trace.Print(TraceLevel.Warning,"Invalid service pack folder: " + path);
                return null;
            }

            return FindUpdates(Directory.GetFiles(path, "Flexible-*.exe"), searchFrom);
        }

        /// <summary>
        /// Unlike the other finders, this keeps the highest parseable version even if it is not
        /// above searchFrom. It returns a FlexVersion rather than a FlexUpdate, or null when the
        /// folder is missing or nothing parses.
        /// </summary>
        public static FlexVersion FindLatestUpdate(string path, FlexVersion searchFrom)
        {

            if (!Directory.Exists(path))
            {
                Program.Trace.Print(TraceLevel.Warning, "Invalid service pack folder: " + path);
                return null;
            }

            FlexVersion latestUpdate=null;
            // The first wildcard accepts any update kind (service pack, patch or hotfix), but the
            // name must carry searchFrom's version without its service pack right after "-V".
            string filenamePattern="Flexible-*-V" + searchFrom.ToStringWithoutServicePack() + "*.exe";
            foreach (string file in Directory.GetFiles(path, filenamePattern))
            {
                FlexVersion version;
                try
                {
                    version=FlexVersion.FromFilenameOrUri(file);
                }
                catch
                {
                    // Files whose names do not parse are skipped silently here, whereas the other
                    // finders trace an error for them.
                    continue;
                }
                if (latestUpdate==null || version.CompareTo(latestUpdate)>0)
                {
                    latestUpdate=version;
                }
            }

            return latestUpdate;
        }


        /// <summary>
        /// The listing is fetched synchronously; a WebClient failure propagates as an exception,
        /// and frmMain catches it and reports it.
        /// </summary>
        public static FlexUpdate[] FindUpdatesFromHttp(string baseUrl, FlexVersion searchFrom)
        {
            WebClient client = new WebClient();
            string content = client.DownloadString(baseUrl);
            return FindUpdates(GetFilesFromHttp(baseUrl, content), searchFrom);
        }

        /// <summary>
        /// Scrapes only anchors whose href is a bare Flexible-...exe name in double quotes, and
        /// appends each name to root with a "/" between them.
        /// </summary>
        private static string[] GetFilesFromHttp(string root, string directoryList)
        {
            Regex rxLink = new Regex(@"<a href=""(Flexible-[^>]*\.exe)"">", RegexOptions.IgnoreCase);

            List<string> list = new List<string>();
            foreach (Match m in rxLink.Matches(directoryList))
            {
                string filename = m.Groups[1].Value;
                list.Add(root + "/" + filename);
            }
            return list.ToArray();

        }

        /// <summary>
        /// filters all relevant servicepacks, hotfixes and patches and
        /// returns updates needsd for searchFrom
        /// </summary>
        public static FlexUpdate[] FindUpdates(string[] filenames, FlexVersion searchFrom)
        {
            // Candidates are added in install order, so callers can apply the array front to back.
            List<FlexUpdate> list = new List<FlexUpdate>();
            FlexUpdate sp = FindLatestServicePack(filenames, searchFrom);
            if (sp != null)
            {
                // Raising searchFrom here means patches and the hotfix are looked for relative to
                // the service pack just chosen.
                searchFrom = sp.Version;
                list.Add(sp);
            }
            FlexUpdate[] patches = FindPatches(filenames, searchFrom);
            if (patches != null)
            {
                list.AddRange(patches);
                // FindPatches returns versions in ascending order, so the last entry is the
                // highest, and the hotfix search starts from it.
                searchFrom = patches[patches.Length - 1].Version;
            }
            FlexUpdate hotfix = FindLatestHotfix(filenames, searchFrom);
            if (hotfix != null)
            {
                list.Add(hotfix);
            }

            // Nothing found yields null rather than an empty array; frmMain checks for both.
            if (list.Count == 0) return null;

            return list.ToArray();
        }


        private static FlexUpdate FindLatestServicePack(string[] filenames, FlexVersion searchFrom)
        {
            FlexUpdate latestUpdate = null;
            string updatePrefix = "Flexible-ServicePack-V";
            // The "^" and "$" anchors apply to the bare filename passed in below, not to the full
            // path or URL.
            Regex rx = new Regex("^" + updatePrefix + searchFrom.ToStringWithoutServicePack() + @".*\.exe$", RegexOptions.IgnoreCase);

            foreach (string filename in filenames)
            {
                if (rx.IsMatch(Helper.GetFilenameFromPathOrUri(filename)))
                {
                    FlexVersion version;
                    try
                    {
                        version = FlexVersion.FromFilenameOrUri(filename);
                    }
                    catch
                    {
                        Program.Trace.Print(TraceLevel.Error, "Invalid service pack filename: " + filename);
                        continue;
                    }

                    // Keeps only versions strictly above searchFrom, and among those the highest,
                    // so at most one service pack is returned.
                    if (version.CompareTo(searchFrom) > 0 && (latestUpdate == null || version.CompareTo(latestUpdate.Version) > 0))
                    {
                        latestUpdate = new FlexUpdate(filename, version);
                    }
                }
            }

            return latestUpdate;
        }

        private static FlexUpdate FindLatestHotfix(string[] filenames, FlexVersion searchFrom)
        {
            FlexUpdate latestUpdate=null;

            string updatePrefix = "Flexible-HotFix-V";
            // Hotfixes use the same name shape as service packs, but a different prefix.
            Regex rx = new Regex("^" + updatePrefix + searchFrom.ToStringWithoutServicePack() + @".*\.exe$", RegexOptions.IgnoreCase);

            foreach (string filename in filenames)
            {
                if (rx.IsMatch(Helper.GetFilenameFromPathOrUri(filename)))
                {
                    FlexVersion version;
                    try
                    {
                        version = FlexVersion.FromFilenameOrUri(filename);
                    }
                    catch
                    {
                        Program.Trace.Print(TraceLevel.Error, "Invalid hotfix filename: " + filename);
                        continue;
                    }

                    // A hotfix counts only if CompareToWithoutServicePackLetter reports it equal
                    // to searchFrom and CompareTo reports it greater. It therefore differs only in
                    // the part the first comparison ignores.
                    if (version.CompareToWithoutServicePackLetter(searchFrom)==0 && version.CompareTo(searchFrom) > 0)
                    {

                        if (latestUpdate==null || version.CompareTo(latestUpdate.Version)>0)
                        {
                            latestUpdate=new FlexUpdate(filename, version);
                        }
                    }
                }
            }

            return latestUpdate;
        }


        /// <summary>
        /// Collects every matching patch, sorts them highest first, and walks down. For each group
        /// that CompareToWithoutServicePackLetter treats as equal, it keeps the highest patch, and
        /// it stops at the first version not above searchFrom. It returns null when nothing remains
        /// or when a ServicePack number is skipped. Example: starting from SP 2 with patches 3a, 3b
        /// and 4 gives [3b, 4]; starting from SP 2 with only a patch at SP 5 gives null, because 5
        /// - 2 &gt; 1.
        /// </summary>
        private static FlexUpdate[] FindPatches(string[] filenames, FlexVersion searchFrom)
        {
            List<FlexUpdate> list = new List<FlexUpdate>();
            
            string prefix = "Flexible-Patch-V" + searchFrom.ToStringWithoutServicePack();
            Regex rx = new Regex("^"+prefix+ @".*\.exe$", RegexOptions.IgnoreCase);

            foreach (string filename in filenames )
            {
                if (rx.IsMatch(Helper.GetFilenameFromPathOrUri(filename)))
                {
                    FlexVersion version;
                    try
                    {
                        version = FlexVersion.FromFilenameOrUri(filename);
                    }
                    catch
                    {
                        Program.Trace.Print(TraceLevel.Error, "Invalid service pack filename: " + filename);
                        continue;
                    }

                    list.Add(new FlexUpdate(filename, version));
                }
                
            }

            // No matching or parseable names at all.
            if (list.Count == 0) return null;

            FlexUpdate[] array = list.ToArray();
            Array.Sort(array);
            // Walking from the highest version lets the first patch met in each group be the one
            // that is kept.
            Array.Reverse(array);//highest first

            list = new List<FlexUpdate>();

            // remove all but latest from same service pack (multiple patches)
            {
                FlexVersion prev = null;
                foreach (FlexUpdate upd in array)
                {
                    //stop if not greater than current version
                    if (upd.Version.CompareTo(searchFrom) <= 0)
                    {
                        break;
                    }

                    //check missing service packs
                    if (prev != null)
                    {
                        // prev is the higher version, so a difference above 1 means a service pack
                        // number between the two is absent from the list.
                        if (prev.ServicePack - upd.Version.ServicePack > 1)
                        {
                            Program.Trace.Print(TraceLevel.Warning, "Missing service pack between " + upd.Version + " and " + prev);
                            return null;
                        }
                    }

                    // A patch is skipped when it compares equal to the last kept one, apart from
                    // the service pack letter.
                    if (prev == null || upd.Version.CompareToWithoutServicePackLetter(prev) != 0)
                    {
                        list.Add(upd);
                        prev = upd.Version;
                    }
                }

                // Every candidate was at or below searchFrom.
                if (list.Count == 0) return null;
                array = list.ToArray();
                Array.Reverse(array);//get back to ascending order

                //check missing service pack between "From" and first found update
                if (array[0].Version.ServicePack - searchFrom.ServicePack > 1)
                {
                    Program.Trace.Print(TraceLevel.Warning, "Missing service pack between " + searchFrom + " and " + array[0].Version);
                    return null;
                }

                return array;
            }

        }

        #endregion

    } //class FlexUpdate

}
