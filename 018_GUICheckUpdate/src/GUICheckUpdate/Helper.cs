/*
 * Returns the last segment of a path or URL: it splits on "/" when one is present, otherwise on
 * "\", and a string with neither comes back whole.
 */
using System;

namespace GUICheckUpdate
{
    static class Helper
    {
        public static string GetFilenameFromPathOrUri(string pathOrUri)
        {
            char sep;
            if (pathOrUri.Contains("/"))
            {
                sep = '/';
            }
            else
            {
                sep = '\\';
            }
            string[] list = pathOrUri.Split(sep);
            return list[list.Length - 1];
        }

    }
}
