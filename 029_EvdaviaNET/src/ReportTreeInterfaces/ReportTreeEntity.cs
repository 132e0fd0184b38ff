/*
 * Holds one node of a report tree with its rule text and codes, and turns a whole subtree into
 * flat text and back. SerializationString writes each node's XML followed by a '|' separator,
 * parent before children. Deserialize splits that text on '|', rebuilds every node, links nodes by
 * matching ID to ParentID, and copies the first node's fields into the current instance. Save and
 * Load move that text through a file, while SaveToWorkbook and LoadFromWorkbook wrap it in a
 * ReportTreeCustomXMLPartContainer stored as a workbook custom XML part keyed by a fixed prefix
 * plus the tree name.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using Evdavia.XLBI;
using Evdavia.NET.ReportingTrees;

namespace Evdavia.NET.ReportTreeInterfaces
{
    [Serializable()]
    [XmlRoot("TreeEntity")]
    public class ReportTreeEntity : TreeEntity
    {

        #region Constructors

        public ReportTreeEntity() : base() { }
        public ReportTreeEntity(string ID, string Name) : base(ID, Name) { }

        public ReportTreeEntity(string ID, string Name, string Rule)
            : base(ID, Name)
        {
            this.BusinessRule = Rule;
        }
        
        /// <summary>
        /// Fills the node from a file written by Save; if the file does not exist, the instance
        /// keeps its default state.
        /// </summary>
        public ReportTreeEntity(string FileName){Load(FileName);}
        /// <summary>
        /// Fills the node from the custom XML part that SaveToWorkbook stored under treeName; if no
        /// part matches, the instance is left unfilled.
        /// </summary>
        public ReportTreeEntity(dynamic workbook, string treeName ){LoadFromWorkbook(workbook, treeName);}

        #endregion
        public string SimpleFilterValue { get; set;}
        
        #region XML API

        /// <summary>
        /// Gets or sets a value which can be used to store a company code
        /// </summary>
        public string CompanyCode { get; set; }

        /// <summary>
        /// Gets or sets the user defined code for an entity
        /// </summary>
        public string Code { get; set; }

        /// <summary>
        /// Gets or sets a value which defines the rule syntax for an entity.
        /// </summary>
        public string BusinessRule { get; set;  }

        /// <summary>
        /// Gets or sets the distribution directive.
        /// </summary>
        public string DistributionDirective { get; set; }

        /// <summary>
        /// A node with its own BusinessRule returns that rule alone, and its children are not
        /// visited. A node without one joins the non-empty results of its children with " OR ", and
        /// a leaf without a rule yields an empty string. For example, a root with no rule whose
        /// children are A (rule "x") and B (no rule, one child with rule "y") yields "x OR y".
        /// </summary>
        private string getAllBusinessRules(ReportTreeEntity rte)
        {
                if (rte.BusinessRule == null)
                {
                    if (rte.Children == null)
                    {
                        return "";
                    }
                    string tmpResult = "";
                    string tmpChildValue = "";

                    foreach (ReportTreeEntity childEntity in rte.Children)
                    {
                        tmpChildValue = getAllBusinessRules(childEntity);
                        if (tmpChildValue.Length > 0)
                        {
                            if (tmpResult.Length > 0)
                            {
                                tmpResult += " OR ";

                            }
                            tmpResult += tmpChildValue;
                        }
                    }
                    return tmpResult;
                }
                else
                {
                    return rte.BusinessRule;
                }
        }

        /// <summary>
        /// Presenting all the business rules for this individual node and all child nodes in return
        /// </summary>
        public string BusinessRules()
        {
            return getAllBusinessRules(this);
        }

        /// <summary>
        /// Gets the modelled MatchRule object
        /// </summary>
        [XmlIgnore]
        public IMatchRule MatchRule
        {
            get
            {
                // Parsed again from BusinessRule on every read, so it is kept out of the XML and
                // any change to BusinessRule shows on the next read.
                return MatchRuleFactory.GetMatchRule(BusinessRule);
            }
        }

        [XmlIgnore]
        public List<IMatchRule> AllMatchRules
        {
            get
            {
                return GetAllRules(this);
            }
        }

        /// <summary>
        /// Unlike getAllBusinessRules, this keeps descending below nodes that have a rule. The list
        /// holds this node's non-null rule followed by those of every descendant, in depth-first
        /// pre-order.
        /// </summary>
        private List<IMatchRule> GetAllRules(ReportTreeEntity startingFromEntity)
        {
            List<IMatchRule> result = new List<IMatchRule>();

            if (startingFromEntity.MatchRule != null)
            {
                result.Add(startingFromEntity.MatchRule);
            }

            if (startingFromEntity.Children != null)
            {
                foreach (ReportTreeEntity childentity in startingFromEntity.Children)
                {
                    result.AddRange(GetAllRules(childentity));
                }
            }


            return result;

        }

        /// <summary>
        /// Produces the serialized string representation for this entity
        /// </summary>
        /// <returns>XML representation of this ReportTreeEntity</returns>
        public string SerializationString()
        {
            string tmpResult = "";

            // Only this node's own properties go into this XML. Each node's XML is followed by two
            // newlines and a '|', so Deserialize can split the pieces on that character.
            tmpResult = ObjectSerializer.Serialize(this, typeof(ReportTreeEntity));
            tmpResult += System.Environment.NewLine;
            tmpResult += System.Environment.NewLine;
            tmpResult += "|";

            if (Children != null)
            {
                foreach (ReportTreeEntity childEntity in Children)
                {
                    tmpResult += childEntity.SerializationString();
                }

            }

            return tmpResult;

        }

        public void Save(string filename)
        {
            if (SupportingFunctions.ContainsIllegalFileNameChars(filename))
                throw new Exception(String.Format(LangResource.GetResValue("REPTREEDLL_INVALIDFILENAME", "The filename {0} contains illegal characters"), filename));
            // Overwrites any existing file; a name with illegal characters is rejected with an
            // exception before anything is written.
            File.WriteAllText(filename, this.SerializationString());
        }


        public void SaveToWorkbook(dynamic workbook, string name)
        {
            // Removes an earlier part stored under the same tree name, so the workbook keeps one
            // part per name; the key matches the container's default ID of prefix, '|' and name.
            dynamic tmpPart = modXLBI.GetCustomXMLPartForSerialisedXLBIObject(workbook, ReportTreeCustomXMLPartContainer.BASE_ID + "|" + name);
            if (tmpPart != null)
            {
                tmpPart.Delete();
            }

            string XML = this.SerializationString();
            ReportTreeCustomXMLPartContainer myInfo = new ReportTreeCustomXMLPartContainer();
            myInfo.Name = name;
            myInfo.TreeXML = XML;

            XmlSerializer XmlSerrializer = new XmlSerializer(typeof(ReportTreeCustomXMLPartContainer));

             StringWriter sw = new StringWriter();
            XmlSerrializer.Serialize(sw, myInfo);
            workbook.CustomXMLParts.Add(sw.ToString());

            sw.Close();
           
        }


        private void Load(string filename)
        {
            if (File.Exists(filename))
            {
                string xml = File.ReadAllText(filename);
                Deserialize(xml);
            }

        }

        private void LoadFromWorkbook(dynamic workbook, string treeName)
        {

            dynamic tmpPart = modXLBI.GetCustomXMLPartForSerialisedXLBIObject(workbook, ReportTreeCustomXMLPartContainer.BASE_ID + "|" + treeName);
            if (tmpPart != null)
            {
                XmlSerializer treeSerializer = new XmlSerializer(typeof(ReportTreeCustomXMLPartContainer));
                StringReader sr = new StringReader(tmpPart.XML);
                // Unwraps the container written by SaveToWorkbook to recover the text made by
                // SerializationString.
                ReportTreeCustomXMLPartContainer objectContainer = (ReportTreeCustomXMLPartContainer)treeSerializer.Deserialize(sr);
                sr.Close();

                this.Deserialize(objectContainer.TreeXML);
            }

        }



        /// <summary>
        /// Searches depth-first from ObjEnt rather than from this instance and returns the first
        /// match in pre-order, or null. IDs are compared as strings with Guid.ToString(), which
        /// gives the lowercase hyphenated form, so IDs stored in another form never match.
        /// </summary>
        public ReportTreeEntity GetChildByID(ReportTreeEntity ObjEnt, System.Guid uniqueID)
        {
            if (ObjEnt.ID == uniqueID.ToString())
            {
                return ObjEnt;
            }
            else
            {
                if (ObjEnt.Children != null)
                {
                    foreach (ReportTreeEntity childEnt in ObjEnt.Children)
                    {
                        ReportTreeEntity tmpResult = GetChildByID(childEnt, uniqueID);
                        if (tmpResult != null)
                        {
                            return tmpResult;
                        }
                    }

                }
            }

            return null;
        }
        private void Deserialize(string XML)
        {
            ReportTreeEntity TreeObj = null;
            ArrayList Entities = new ArrayList();

            string[] pieces = XML.Split(new char[] { '|' });

            for (int i = 0; i < pieces.Length; i++)
            {
                string piece = pieces[i];
                // Skips empty or whitespace-only pieces, such as the text after the last '|'.
                if (piece.Trim().Length > 0)
                {
                    TreeObj = (ReportTreeEntity)ObjectSerializer.Deserialize(piece, typeof(ReportTreeEntity));

                    Entities.Add(TreeObj);

                }

            }
            //Nested structure parenting
            foreach (ReportTreeEntity childEnt in Entities)
            {
                // Every pair of nodes is compared, so a node is attached under each node whose ID
                // equals its ParentID; the work grows with the square of the node count.
                foreach (ReportTreeEntity tmpEnt in Entities)
                {

                    if (childEnt.ID == tmpEnt.ParentID)
                    {
                        childEnt.AddChild(tmpEnt);
                    }
                }
            }
            //Finally,morph
            TreeObj = (ReportTreeEntity)Entities[0];
            // The first piece is the root, because SerializationString writes a node before its
            // children. Its fields and child list are copied into this instance, which is how the
            // file and workbook constructors fill themselves.
            this.Name = TreeObj.Name;
            this.ID = TreeObj.ID;
            this.Code = TreeObj.Code;
            this.CompanyCode = TreeObj.CompanyCode;

            this.Parent = TreeObj.Parent;
            this.Children = TreeObj.Children;
            this.BusinessRule = TreeObj.BusinessRule;
            this.DistributionDirective = TreeObj.DistributionDirective;
        }

        #endregion
    }
}
