/*
 * Declares the contract for a launcher element: a node in a parent and children tree with an id,
 * task command, type, display text and state flags. It also declares find, copy, path and
 * UI-attachment operations.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Sage.Erp100.Launcher.Data.Interfaces
{
    public interface ILauncherElement 
    {
        ILauncherElement Find(String findValue, FindType findType);

        ILauncherElement Parent { get; set; }

        String TaskCommand { get; set; }

        String Id { get; set; }

        ElementType ElementType { get; set; }

        List<ILauncherElement> Children { get; set; }

        void CopyFrom(ILauncherElement source);

        string ElementPath();

        String Location { get; }

        Boolean HasChildren { get; }

        Boolean IsUserDefined { get; set; }

        String ImageId { get; set; }

        String Description { get; set; }

        String SubDescription { get; set; }

        String TipContent { get; set; }

        Boolean LaunchExternal { get; set; }

        Boolean Expanded { get; set; }

        Boolean CanModify { get; set; }

        Boolean Enabled { get; set; }

        Boolean Visible { get; set; }

        int NaturalOrder { get; set; }

        /// <summary>
        /// The generic signature returns the same concrete Component type the caller passed in.
        /// </summary>
        T AttachUi<T>(T uiElement) where T : Component;
    }
}
