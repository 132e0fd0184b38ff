namespace Sage.Fenrerix.Common
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;

    /// <summary>
    /// Validation methods.
    /// </summary>
    public static class Utility
    {
        /// <summary>
        /// Validates item description will be accepted by the API.
        /// </summary>
        /// <param name="itemList">The item list.</param>
        /// <returns><c>true</c> if we need to explicitly handle encoding within a request, otherwise <c>false</c>.</returns>
        public static bool RequiresEncoding(IDictionary<string, double> itemList)
        {
            foreach (var item in itemList.Keys)
            {
                // A key made only of whitespace, or an empty key (All returns true on empty),
                // needs encoding.
                if (item.All(Char.IsWhiteSpace))
                {
                    return true;
                }

                // Double quotes and closing brackets need encoding.
                if (item.Any(c => c == '"' || c == ']'))
                {
                    return true;
                }

                // Control characters below space and any character above 127, such as accented
                // letters, need encoding.
                if (item.Any(c => c < ' ' || c > 127))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Validates item entries.
        /// </summary>
        /// <param name="itemList">The item list.</param>
        /// <exception cref="ArgumentNullException">When passing a null <paramref name="itemList"/></exception>
        /// <exception cref="ArgumentOutOfRangeException">When the item list is out of bounds, or blank</exception>
        /// <exception cref="ApplicationException">When an item name is blank</exception>
        public static void ValidateItems(IDictionary<string, double> itemList)
        {
            if (itemList == null)
            {
                throw new ArgumentNullException("itemList");
            }

            // Allows 1 to 99 items; both an empty list and 100 or more items throw.
            if (itemList.Count == 0 || itemList.Count > 99)
            {
                throw new ArgumentOutOfRangeException("itemList");
            }

            foreach (var item in itemList.Keys)
            {
                // Whitespace-only descriptions pass this check; only null or empty ones fail.
                if (string.IsNullOrEmpty(item))
                {
                    throw new ApplicationException("Item description cannot be blank.");
                }
            }
        }

        /// <summary>
        /// Validates the file prior to upload.
        /// </summary>
        /// <param name="attachments">An array of file names.</param>
        /// <exception cref="ArgumentNullException">When passing a null <paramref name="attachments"/></exception>
        /// <exception cref="ArgumentOutOfRangeException">When the amount of attachments is out of bounds</exception>
        public static void ValidateFiles(IList<string> attachments)
        {
            if (attachments == null)
            {
                throw new ArgumentNullException("attachments");
            }

            // An empty list throws ArgumentNullException, the same type as a null list.
            if (attachments.Count == 0)
            {
                throw new ArgumentNullException("attachments");
            }

            // At most four attachments are allowed; each one is then validated and the first
            // failure throws.
            if (attachments.Count > 4)
            {
                throw new ArgumentOutOfRangeException("attachments");
            }

            foreach (var file in attachments)
            {
                ValidateFile(file);
            }
        }

        /// <summary>
        /// Validates an attachment.
        /// </summary>
        /// <param name="fileName">The file to validate.</param>
        /// <exception cref="ArgumentNullException">When passing a null or blank <paramref name="fileName"/></exception>
        /// <exception cref="ArgumentOutOfRangeException">When <paramref name="fileName"/> does not exist on disk or fails file size or type check</exception>
        public static void ValidateFile(string fileName)
        {
            if (string.IsNullOrWhiteSpace(fileName))
            {
                throw new ArgumentNullException("fileName");
            }

            if (!File.Exists(fileName))
            {
                // A missing file throws FileNotFoundException, not the ArgumentOutOfRangeException
                // the documentation lists.
                throw new FileNotFoundException(fileName);
            }

            // The extension check ignores case, so ".PDF" passes; file content is not inspected.
            if (!Path.GetExtension(fileName).Equals(Constants.FileAttachmentExt, StringComparison.OrdinalIgnoreCase))
            {
                throw new ArgumentOutOfRangeException(fileName);
            }

            // FileShare.ReadWrite allows the size check even when another process has the file
            // open for writing.
            using (var fs = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                // The limit is 5242880 bytes, which is 5 MiB; a file of exactly that size passes.
                if (fs.Length > Constants.FileAttachmentMaxSize)
                {
                    throw new ArgumentOutOfRangeException(fileName);
                }
            }
        }
    }
}
