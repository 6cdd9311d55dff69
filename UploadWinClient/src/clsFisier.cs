/*
 * Holds one file's identifiers, local path, parent id, byte offset and check-out state, and offers
 * a shared helper that strips characters the file system rejects in file names.
 */
using System;
using System.IO;
using System.Text.RegularExpressions;
using System.Security.Cryptography;

namespace UploadWinClient
{
    public class clsFisier
    {
        public string GUIDFile;
        public string GUIDFileBase;
        public string FilePath;
        public int IdParent;
        public Int64 Offset;
        public bool CheckOut;
        public string GuidCheckOut;

        /// <summary>
        /// Builds a regex character class from every invalid file-name character, each escaped with
        /// Regex.Escape so characters such as backslash stay literal inside the brackets.
        /// </summary>
        private static readonly string fileNameCleanerExpression = "[" + String.Join("",
                Array.ConvertAll<char, string>(Path.GetInvalidFileNameChars(),
                    delegate(char x) { return Regex.Escape(x.ToString()); })) + "]";
        private static Regex fileNameCleaner = new Regex(fileNameCleanerExpression, RegexOptions.Compiled);

        public static string CleanFileName(string fileName)
        {
            // Matches are deleted rather than replaced, so "a?b.txt" becomes "ab.txt" wherever '?'
            // is an invalid file-name character.
            return fileNameCleaner.Replace(fileName, "");
        }

        public clsFisier(string pGUIDFile, string pGUIDFileBase, string pFilePath, int pIdParent, Int64 pOffset, bool pCheckOut, string pGuidCheckOut)
        {
            GUIDFile = pGUIDFile;
            GUIDFileBase = pGUIDFileBase;
            FilePath = pFilePath;
            IdParent = pIdParent;
            Offset = pOffset;
            CheckOut = pCheckOut;
            GuidCheckOut = pGuidCheckOut;
        }
    }
}
