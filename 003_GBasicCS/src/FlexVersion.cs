using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace GBasicCS
{
    /// <summary>
    /// A version of Flexible: "Major.Minor.Build", then an optional service pack with its patch
    /// letter ("-SP2", "-SP2a"), then an optional product tag of a special build ("-ACME").
    /// Update files carry it after "-V": Flexible-ServicePack-V12.3.0-SP2.exe,
    /// Flexible-Patch-V12.3.0-SP2a.exe, Flexible-HotFix-V12.3.0-SP2b.exe.
    /// </summary>
    public class FlexVersion
    {
        private static readonly Regex _rxVersion = new Regex(@"^(\d+)\.(\d+)\.(\d+)(?:-SP(\d+)([a-z]?))?(?:-(.+))?$", RegexOptions.IgnoreCase);
        private static readonly Regex _rxFilename = new Regex(@"^Flexible-[A-Za-z]+-V(.+)\.exe$", RegexOptions.IgnoreCase);

        private int[] _numbers = new int[3];
        private int _servicePack;
        private string _letter;
        private string _productTag;

        public int ServicePack
        {
            get { return _servicePack; }
        }

        /// <summary>
        /// Empty for the standard product.
        /// </summary>
        public string ProductTag
        {
            get { return _productTag; }
        }

        /// <summary>
        /// Reads a version text; throws FormatException when it is not one.
        /// </summary>
        internal static FlexVersion Parse(string text)
        {
            Match m = _rxVersion.Match(text == null ? String.Empty : text.Trim());
            if (!m.Success)
            {
                throw new FormatException("Invalid version: <" + text + ">");
            }
            FlexVersion ret = new FlexVersion();
            for (int i = 0; i < 3; i++)
            {
                ret._numbers[i] = Int32.Parse(m.Groups[i + 1].Value, CultureInfo.InvariantCulture);
            }
            ret._servicePack = m.Groups[4].Success ? Int32.Parse(m.Groups[4].Value, CultureInfo.InvariantCulture) : 0;
            ret._letter = m.Groups[5].Value.ToLowerInvariant();
            ret._productTag = m.Groups[6].Value;
            return ret;
        }

        /// <summary>
        /// The version in the name of an update file, given by path or URI; throws
        /// FormatException when the name is not one of an update.
        /// </summary>
        public static FlexVersion FromFilenameOrUri(string filename)
        {
            string name = filename.Substring(filename.LastIndexOfAny(new char[] { '/', '\\' }) + 1);
            Match m = _rxFilename.Match(name);
            if (!m.Success)
            {
                throw new FormatException("Invalid update filename: <" + filename + ">");
            }
            return Parse(m.Groups[1].Value);
        }

        public string ToStringWithoutServicePack()
        {
            return _numbers[0] + "." + _numbers[1] + "." + _numbers[2];
        }

        public override string ToString()
        {
            string ret = ToStringWithoutServicePack();
            if (_servicePack != 0 || _letter.Length != 0)
            {
                ret += "-SP" + _servicePack + _letter;
            }
            if (_productTag.Length != 0)
            {
                ret += "-" + _productTag;
            }
            return ret;
        }

        /// <summary>
        /// Orders by version numbers, then service pack, then patch letter (no letter first).
        /// </summary>
        public int CompareTo(FlexVersion other)
        {
            int ret = CompareToWithoutServicePackLetter(other);
            return ret != 0 ? ret : String.CompareOrdinal(_letter, other._letter);
        }

        public int CompareToWithoutServicePackLetter(FlexVersion other)
        {
            for (int i = 0; i < 3; i++)
            {
                if (_numbers[i] != other._numbers[i])
                {
                    return _numbers[i].CompareTo(other._numbers[i]);
                }
            }
            return _servicePack.CompareTo(other._servicePack);
        }
    }
}
