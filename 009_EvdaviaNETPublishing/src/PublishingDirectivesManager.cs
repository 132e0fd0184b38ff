/*
 * Manages the directive files with the rul extension in one folder: it lists them, loads each
 * file's e-mail target, and renames or deletes files. Paths are built by joining the folder and a
 * name with a backslash.
 */
using System;
using System.IO;
using System.Collections.Generic;
using Evdavia.NET.Publishing.Interfaces;
namespace Evdavia.NET.Publishing
{
	public class PublishingDirectivesManager
	{
		private const string DIRECTIVE_FILE_EXTENSION = "rul";
		
		private string _disPath = "";
		
		/// <summary>
		/// Creates the folder when it is missing, so that FileList and the path operations can rely
		/// on it.
		/// </summary>
		public PublishingDirectivesManager(string disPath)
		{
			_disPath = disPath;
			if (System.IO.Directory.Exists(disPath) == false)
			{
				System.IO.Directory.CreateDirectory(_disPath);
			}
		}
		
		public string[] FileList()
		{
		    return Directory.GetFiles(_disPath, "*." + DIRECTIVE_FILE_EXTENSION);
        }


        public List<Object> getAllOutLookObjects()
        {
            return new List<object>();
        }


        /// <summary>
        /// Fully loads each directive file through PublishingDirective and keeps only its e-mail
        /// target, in the order Directory.GetFiles returns the files.
        /// </summary>
        public List<EmailMessage> getAllEmailDirectives()
        {
            List<EmailMessage> lstDirectives = new List<EmailMessage>();

            foreach (string fl in this.FileList())
            {
                PublishingDirective directive = new PublishingDirective(fl);
                lstDirectives.Add((EmailMessage)directive.EmaileDirective);
            }

            return lstDirectives;
        }

     

		public void RenameDirective(string Name, string NewName)
		{
			string oldPath = null;
			string newPath = null;

			// Adds the extension unless the name already ends in .rul in any case: Sales becomes
			// Sales.rul, while Q1.RUL stays as it is. NewName always gets .rul appended.
			string fileExt = Name.Length > 4 ? Name.Substring(Name.Length -4) : "";
			if ((fileExt).ToLower() != ("." + DIRECTIVE_FILE_EXTENSION))
			{
				Name = Name + ("." + DIRECTIVE_FILE_EXTENSION);
			}


			oldPath = _disPath + @"\" + Name;
			newPath = _disPath + @"\" + NewName + "." + DIRECTIVE_FILE_EXTENSION;

			// A missing source file raises an exception with a localized message whose {0} is the
			// full old path.
			if (System.IO.File.Exists(oldPath))
			{
				System.IO.File.Move(oldPath, newPath);
			}
			else
			{
                var msg = LangResource.GetResValue("PUBLISH_FILE_NOTEXISTS", "The file {0} does not exist");
				throw new Exception(string.Format(msg ,oldPath));
			}
		}
		public void DeleteDirective(string Name)
		{
			string path = "";
			// Here the extension is always appended, so Name must be given without it.
			Name = Name + ("." + DIRECTIVE_FILE_EXTENSION);
			path = _disPath + @"\" + Name;
			if (System.IO.File.Exists(path))
			{
				System.IO.File.Delete(path);
			}
			else
			{
                var msg = LangResource.GetResValue("PUBLISH_FILE_NOTEXISTS", "The file {0} does not exist");
                throw new Exception(string.Format(msg, path));
            }
		}
	}
}
