using System;
using System.IO;
using System.Collections.Generic;
using System.Windows.Forms;
using Evdavia.NET.InternalConnectivity;
using Evdavia.NET.Interfaces;
using Evdavia.NET.Integration.Interfaces;
using Evdavia.NET.Types;

namespace Evdavia.NET
{
    /// <summary>
    /// Summary description for Application.
    /// </summary>
    [Serializable]
	public class Application : EvdaviaObject, IApplication
	{
        public event RepositoryCopiedEventHandler RepositoryCopied;
        public delegate void RepositoryCopiedEventHandler(string from, string to);
        #region public Instance methods
				
		/// <summary>
		/// Every new Application wipes the shared session state, so a second instance resets
		/// variables and paths that an earlier one set.
		/// </summary>
		public Application()
		{
            GlobalSessionState.PurgeState();
        }

        ~Application()
        {
        }


        #region public properties
        /// <summary>
        /// Returns a collection holding the repository of the current session.
        /// </summary>
        public RepositoryCollection Repositories
        {
            // Always yields a collection of exactly one Repository, parented to this Application,
            // after the metadata has been ensured for the current session variables.
            get
            {
                try
                {
                    Connectivity.EnsureMetaDataExists(this.SessionVariables);

                    Repository repo = new Repository();
                    RepositoryCollection repos = new RepositoryCollection();
                    repo.Parent = this;
                    repos.Add(repo);
                    return repos;
                }
                catch (Exception ex)
                {
                    // Rethrowing with "throw ex" resets the stack trace to this line.
                    throw ex;
                }
            }
        }

        /// <summary>
        /// Returns an ImportFilesCollection containing the current import files within the current Report Update folder
        /// (see the ReportUpdatePath property). Use this collection in conjunction with the IRepository.ProcessImportFile
        /// method to process upgrade files from Evdavia. Please note that ImportFile entries are not automatically removed from
        /// the file system once they have been successfully processed.
        /// </summary>
        public ImportFilesCollection ImportFiles
        {
            // A new collection is built on every read, so each access rescans the folder tree.
            get
            {
                ImportFilesCollection importFiles = new ImportFilesCollection();
                string sImportFileFolder = GlobalSessionState.ReportUpdateFilePath();

                if (Directory.Exists(sImportFileFolder))
                {

                    AppendImportFiles(ref importFiles, sImportFileFolder);
                }
                else
                {
                    // A missing update folder raises an error rather than returning an empty
                    // collection.
                    throw new Exception(string.Format("The specified Import folder {0} does not exist.", sImportFileFolder));
                }


                return importFiles;
            }
        }

        /// <summary>
        /// Recursively iterates through the supplied folder and all subfolders to locate Evdavia Import Files (*.al_)
        /// then returns a colleciton of those files in the order they were detected
        /// </summary>
        /// <param name="importFiles"></param>
        /// <param name="Path"></param>
        private void AppendImportFiles(ref ImportFilesCollection importFiles, string Path)
        {
            // A folder that vanished between listing and recursion is skipped silently.
            if (Directory.Exists(Path))
            {

                DirectoryInfo di = new DirectoryInfo(Path);
                // Files in a folder are added before any files in its subfolders, giving a
                // depth-first, parent-first order.
                FileInfo[] files = di.GetFiles("*.al_");

                foreach (FileInfo file in files)
                {
                    importFiles.Add(new ImportFile(file.FullName));
                }
                DirectoryInfo[] dirs = di.GetDirectories();
                foreach (DirectoryInfo dir in dirs)
                {
                    AppendImportFiles(ref importFiles, dir.FullName);
                }


            }
        }

        /// <summary>
        /// Backs up without prompting, so an existing file at BackupFile is deleted and replaced.
        /// </summary>
        public void BackupRepository(string RepositoryPath, string BackupFile)
        {
            BackupRoutines bkRoutines = new BackupRoutines();
            bkRoutines.Backup(BackupFile, RepositoryPath, false);
        }

        /// <summary>
        /// Restores without prompting, so the contents of an existing RestorePath are replaced.
        /// </summary>
        public void RestoreRepository(string BackupFile, string RestorePath)
        {
            RestoreRepository(BackupFile, RestorePath, true);
        }

        /// <summary>
        /// Without OverwriteExistingFiles the user is asked before an existing RestorePath is emptied.
        /// </summary>
        public void RestoreRepository(string BackupFile, string RestorePath, bool OverwriteExistingFiles)
        {
            BackupRoutines bkRoutines = new BackupRoutines();
            bkRoutines.Restore(BackupFile, RestorePath, !OverwriteExistingFiles);
        }

        /// <summary>
        /// This function will copy the specified repository from one location to another.
        /// This includes the <evdavia.mdb>, templates and the _logs folder.
        /// </summary>
        /// <param name="RepositoryFolder">The folder location where the Repository exists</param>
        /// <param name="TargetFolder">The folder where the repository will be copied to</param>
        public void CopyRepository(string RepositoryFolder, string TargetFolder)
        {
          
            DirectoryInfo SourceDirectory = new DirectoryInfo(RepositoryFolder);
            DirectoryInfo TargetDirectory = new DirectoryInfo(TargetFolder);

            CommonRoutines.CopyAll(SourceDirectory, TargetDirectory);

            // Raised only after the whole tree has been copied; an exception in CopyAll means no
            // event.
            if (this.RepositoryCopied != null)
            {
                this.RepositoryCopied.Invoke(RepositoryFolder, TargetFolder);
            }

            TargetDirectory = null;

        }

        /// <summary>
        /// Adding an existing Name replaces its entry, so the last value set wins; the dictionary
        /// is created on first use.
        /// </summary>
        public void AddSessionVariable(string Name, string Value, bool IncludeAsSystemVariable)
        {

            if (GlobalSessionState.SessionVariables == null)
            {
                GlobalSessionState.SessionVariables = new Dictionary<string, ISessionVariable>();
                
            }
            SessionVariable vari = new SessionVariable(Name, Value, IncludeAsSystemVariable);
         
            if (GlobalSessionState.SessionVariables.ContainsKey(Name) == true)
            {
                GlobalSessionState.SessionVariables.Remove(Name);
                GlobalSessionState.SessionVariables.Add(Name, vari);

            }
            else
            {
                GlobalSessionState.SessionVariables.Add(Name, vari);
            }
        }

        /// <summary>
        /// Defaults IncludeAsSystemVariable to false.
        /// </summary>
        public void AddSessionVariable(string Name, string Value)
        {
            AddSessionVariable(Name, Value, false);
        }

        /// <summary>
        /// This property returns a list of elevated session variables that exist within the current session.
        /// </summary>
        public Dictionary<string, ISessionVariable> SessionVariables
        {
            // Returns the shared dictionary itself, which may be null until a variable is added or
            // it is assigned.
            get
            {
                return GlobalSessionState.SessionVariables;
            }
            set
            {
                GlobalSessionState.SessionVariables = value;
            }
        }

        /// <summary>
        /// This property is used to specify the location of the parent folder that holds a set of Evdavia repositories.
        /// </summary>
        public string CorePath
        {
            get
            {
                return GlobalSessionState.CorePath;
            }
            set
            {
                
                GlobalSessionState.CorePath = value;
                
            }
        }



        /// <summary>
        /// This property is used to set the location of Evdavia Import Files to be utilized by the SDK. This path may point to
        /// any folder within the file system.
        /// </summary>
        public string ReportUpdatePath
        {
            get
            {
                // Reads through ReportUpdateFilePath() rather than the stored ReportUpdatePath, so
                // the value returned may differ from the value set.
                return GlobalSessionState.ReportUpdateFilePath();
            }
            set
            {
                GlobalSessionState.ReportUpdatePath = value;
            }
        }
        #endregion
        #endregion
    }
}
