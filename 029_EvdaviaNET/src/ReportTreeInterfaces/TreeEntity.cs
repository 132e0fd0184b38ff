/*
 * Represents one node of a tree keyed by ID, with a name, a parent link and a child collection
 * that is created on first add. For XML, only ID, Name and ParentID are written as attributes, so
 * a serialized node keeps its link upward only as the parent's ID. Setting Parent keeps ParentID
 * in step, and AddChild and ClearParent update both ends of the link.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Evdavia.NET.ReportTreeInterfaces
{
    /// This is the TreeEntity class that defines additional properties and methods for 
    /// Tree Entities on top of the base Entity Object class.
    [Serializable]
    [XmlRoot("TreeEntity")]
    public class TreeEntity : ITreeEntity
    {
        private string _ID = "0";
        [XmlAttribute("ID")]
        public string ID
        {
            get { return _ID; }
            set { _ID = value; }
        }

        private string _Name = "";
        [XmlAttribute("Name")]
        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        private TreeEntityCollection _children;
        [XmlIgnore]
        public TreeEntityCollection Children
        {
            get { if (this._children == null) { return null; } else	{ return _children; } }
            set { _children = value; }
        }

        private IEntityObject _parent;
        [XmlIgnore]
        public IEntityObject Parent
        {
            get { return _parent; }
            set
            {
                // A parent's ID is copied into ParentID at the moment of assignment, and assigning
                // null sets ParentID to an empty string.
                _parent = value;
                if (_parent != null)
                {
                    strParentID = _parent.ID;
                }
                else
                {
                    strParentID = "";
                }
            }
        }

        private string strParentID = "";
        [XmlAttribute("ParentID")]
        public string ParentID
        {
            get { return strParentID; }
            set { strParentID = value; }
        }

        public TreeEntity()
	    {
        }

        public TreeEntity(string ID, string Name)
        {
            this.ID = ID;
            this.Name = Name;
        }

        public void AddChild(ITreeEntity child)
        {
            if (this._children == null)
            {
                _children = new TreeEntityCollection();
            }
            // A blank or whitespace-only ID is refused because children are keyed by ID; the
            // message comes from LangResource, which falls back to the given default text.
            if (child.ID.Trim().Length <= 0)
            {
                throw (new Exception(Evdavia.NET.ReportingTrees.LangResource.GetResValue("REPTREEDLL_ERRMSG_NOID_SPECIFIED", "No Id Specified for item")));
            }
            // The child is added before its Parent is set, so a duplicate ID makes the keyed
            // collection throw and leaves the child's parent unchanged.
            this._children.Add(child);
            child.Parent = this;
        }

        public void ClearParent()
        {
            if (Parent != null)
            {
                ((ITreeEntity)Parent).Children.Remove(this);
                // Clearing Parent through its setter also empties ParentID; the reset after this
                // block covers a node whose ParentID was set, for example from XML, without a
                // Parent object.
                Parent = null;
            }
            strParentID = "";
        }
    }
}// End Of Namespace Evdavia.NET.ReportTreeInterfaces
