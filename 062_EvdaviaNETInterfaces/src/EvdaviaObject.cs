using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace Evdavia.NET.Interfaces
{
	/// <summary>
	/// Base interface of all descriptor objects.
	/// </summary>
	public interface IEvdaviaObject
	{
		/// <summary>
		/// The objects id
		/// </summary>
		string ID { get; set; }

		/// <summary>
		/// The friendly name of the object.
		/// </summary>
		string Name { get; set; }

		/// <summary>
		/// The parent object
		/// </summary>
		IEvdaviaObject Parent { get; set; }
	}

	/// <summary>
	/// Serializable base class for descriptor classes.
	/// </summary>

	[Serializable]
	[Browsable(true)]
	public class EvdaviaObject : MarshalByRefObject, IEvdaviaObject
	{
		/// <summary>
		/// Backing fields get serialized with the object; renaming them changes the serialized
		/// form.
		/// </summary>
		private string myID;
		private string myName;
		private IEvdaviaObject myParent;

		/// <summary>
		/// The objects id
		/// </summary>
		public string ID
		{
			get { return myID; }
			set { myID = value; }
		}

		/// <summary>
		/// The friendly name of the object.
		/// </summary>
		public string Name
		{
			get { return myName; }
			set { myName = value; }
		}

		/// <summary>
		/// The parent object
		/// </summary>
		public IEvdaviaObject Parent
		{
			get { return myParent; }
			set { myParent = value; }
		}
	}

	/// <summary>
	/// Embedded collection.
	/// </summary>
	[Serializable]
	public class EvdaviaCollection : KeyedCollection<string, IEvdaviaObject>
	{
		/// <summary>
		/// Abstract override .
		/// </summary>

		protected override string GetKeyForItem(IEvdaviaObject item)
		{
			// The ID is the collection key. Adding a second item with the same ID throws, and
			// adding a null item fails here. Changing ID after the item is added does not re-key
			// it, so lookups by the new ID miss unless ChangeItemKey is used.
			return item.ID;
		}
	}

	/// <summary>
	/// Repository collection.
	/// </summary>
	[Serializable]
	public class RepositoryCollection : EvdaviaCollection
	{
	}

	/// <summary>
	/// Keyed by ID like the other collections. Any IEvdaviaObject can be added; the item type is
	/// not checked.
	/// </summary>
	[Serializable]
	public class ReportCollection : EvdaviaCollection
	{
	};

	/// <summary>
	/// Keyed by ID, so two folders with the same ID cannot share one collection.
	/// </summary>
	[Serializable]
	public class FolderCollection : EvdaviaCollection
	{
	};

	/// <summary>
	/// Listing of report requests.
	/// </summary>
	[Serializable]
	public class RequestCollection : EvdaviaCollection
	{
	}

	/// <summary>
	/// The parameters associated with a report.
	/// </summary>
	[Serializable]
	public class ParameterCollection : EvdaviaCollection
	{
	}

	/// <summary>
	/// Tenant listing.
	/// </summary>
	[Serializable]
	public class TenantCollection : EvdaviaCollection
	{
	}

	/// <summary>
	/// Import file listing.
	/// </summary>
	[Serializable]
	public class ImportFilesCollection : EvdaviaCollection
	{
	}

	/// <summary>
	/// Connections listing.
	/// </summary>
	[Serializable]
	public class ConnectionCollection : EvdaviaCollection
	{
	}
}
