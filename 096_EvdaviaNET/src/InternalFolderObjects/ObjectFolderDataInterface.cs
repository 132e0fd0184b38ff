/*
 * Lists the repository's groups through CSAASGroup and wraps each one as a Folder under the given
 * parent, keeping the group's Name and its ID converted to a string.
 */
using System.Collections;
using Evdavia.NET.Interfaces;
using FENVELIN;
using GARMEFEN;
using Evdavia.NET.InternalConnectivity;

namespace Evdavia.NET.InternalFolderObjects
{
    internal static class ObjectFolderDataInterface
    {
        internal static ArrayList GetFolders(IEvdaviaObject caller, string CorePath)
        {
            CSAASGroup oGroup = new CSAASGroup(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));
            return oGroup.GetListOf();
        }
        internal static Evdavia.NET.Interfaces.FolderCollection GetFolderObjects(EvdaviaObject Parent)
        {
            Evdavia.NET.Interfaces.FolderCollection Folders = new Evdavia.NET.Interfaces.FolderCollection();
            Folder folder = null;

            // The parent's own Parent must be an Application; any other type makes this cast throw
            // InvalidCastException.
            Application app = (Application)Parent.Parent;

            // Every item in the returned list is cast to CSAASGroup.
            foreach (CSAASGroup oGroup in GetFolders(Parent, app.CorePath))
            {
                folder = new Folder();
                folder.Name = oGroup.Name;
                folder.ID = oGroup.ID.ToString();
                folder.Parent = Parent;
                Folders.Add(folder);
            }

            return Folders;
        }
    }
}
