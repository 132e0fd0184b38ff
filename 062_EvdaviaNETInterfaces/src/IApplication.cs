using Evdavia.NET.Types;

namespace Evdavia.NET.Interfaces
{
	/// <summary>
	/// The application interface.
	/// </summary>
	public interface IApplication
	{
		/// <summary>
		/// All respositories on the instance of the API.
		/// </summary>
		RepositoryCollection Repositories { get; }

		/// <summary>
		/// Current Import files
		/// </summary>
		ImportFilesCollection ImportFiles { get; }

		/// <summary>
		/// Backup a Evdavia repository.
		/// </summary>
		/// <param name="RepositoryPath">Y:MyEvdaviaRepository</param>
		/// <param name="BackupFile">Y:MyBackup.nbk</param>
		void BackupRepository(string RepositoryPath, string BackupFile);

		/// <summary>
		/// Restore a Evdavia repository from the backup.
		/// </summary>
		/// <param name="BackupFile">Y:MyBackup.nbk</param>
		/// <param name="RestorePath">Y:MyEvdaviaRepository\</param>
		void RestoreRepository(string BackupFile, string RestorePath);

		/// <summary>
		/// Restore a Evdavia from the backup allowing control if files can be overwritten.
		/// </summary>
		/// <param name="BackupFile">Backup file to restore from</param>
		/// <param name="RestorePath">Target to restore the repository to.</param>
		/// <param name="OverwriteExistingFiles">When true any existing files will be overwritten.</param>
		void RestoreRepository(string BackupFile, string RestorePath, bool OverwriteExistingFiles);

		/// <summary>
		/// Copy the full repository from one folder to another
		/// </summary>
		/// <param name="RepositoryFolder">Folder oft he repository to copy</param>
		/// <param name="TargetFolder">Where to copy to</param>
		void CopyRepository(string RepositoryFolder, string TargetFolder);
	}
}
