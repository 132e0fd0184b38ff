/*
 * Manages named reporting trees kept either as ".tre" files in a folder or as custom XML parts
 * inside a workbook object, with the choice fixed by which constructor is used. Each public
 * operation branches on _useworkbookstorage. File mode builds paths from the wrapped folder path,
 * the tree name and ".tre", while workbook mode walks the workbook's CustomXMLParts through
 * dynamic calls. Existence checks gate loading and workbook deletion, and renaming is a copy
 * followed by a delete.
 */
using System;
using System.Collections.Generic;
using Evdavia.XLBI;
using System.IO;
using Evdavia.NET.ReportingTrees;

namespace Evdavia.NET.ReportTreeInterfaces
{
  public class ReportTreeManager
  {
    private object _wb;
    /// <summary>
    /// Set only by the workbook constructor; while false, _treeFilesPath is the storage location
    /// for every operation.
    /// </summary>
    private bool _useworkbookstorage;
    private string _treeFilesPath = "";

    public ReportTreeManager(string treeFilesPath)
    {

      _treeFilesPath = treeFilesPath;
      // Ensures the folder exists up front, so later GetFiles calls in file mode do not fail on a
      // missing folder.
      PrepareAndAssertForFileStorage();

    }

    public ReportTreeManager(object workbook)
    {
      _wb = workbook;
      _useworkbookstorage = true;
    }

    private void PrepareAndAssertForFileStorage()
    {


      bool existAndAccess = false;
      try
      {
        // Directory.Exists returns false rather than throwing for most bad paths, so such problems
        // usually surface in the create step below.
        existAndAccess = System.IO.Directory.Exists(_treeFilesPath);
      }
      catch (Exception ex)
      {
        throw new Exception(string.Format(LangResource.GetResValue("REPTREEDLL__ERRMSG_TREEFOLDER_ERRORLOCATING", "An error occurred trying to locate the Reporting Trees folder [{0}]. The error was: {1}"), _treeFilesPath, ex.Message));
      }

      try{
      if (!existAndAccess)
      {
          System.IO.Directory.CreateDirectory(_treeFilesPath);

      }
      }
      catch (Exception ex)
      {
        throw new Exception(string.Format(LangResource.GetResValue("REPTREEDLL_ERRMSG_TREEFOLDER_ERRORCREATING", "An error occurred trying to create the Reporting Trees folder [{0}]. The error was: {1}"), _treeFilesPath, ex.Message));
      }
    }

    /// <summary>
    /// Returns null instead of throwing when no tree of that name is found.
    /// </summary>
    public ReportTreeEntity GetExistingReportingTree(string treeName)
    {
      ReportTreeEntity rte = null;
      if (DoesTreeExist(treeName))
      {
        if (_useworkbookstorage)
        {

          rte = new ReportTreeEntity(_wb, treeName);
        }
        else
        {
          rte = new ReportTreeEntity(GetTreeFilePathForTreeName(treeName));
        }
      }

      return rte;
    }
    public string[] TreeList()
    {
      if (_useworkbookstorage)
      {
        return GetTreeNameListFromWorkbook(_wb).ToArray();

      }
      // Returns full paths as produced by GetFiles, not bare names; DoesTreeExist depends on this
      // by comparing against a full path.
      return System.IO.Directory.GetFiles(_treeFilesPath, "*.tre");

    }
    /// <summary>
    /// Like TreeList, but file results are reduced to bare names, e.g. "C:\trees\Sales.tre" becomes
    /// "Sales".
    /// </summary>
    public string[] GetTreeList()
    {
      if (_useworkbookstorage)
        return GetTreeNameListFromWorkbook(_wb).ToArray(); ;
      string[] files = System.IO.Directory.GetFiles(_treeFilesPath, "*.tre");
      for (int i = 0; i < files.Length; i++)
      {
        string fileName = new FileInfo(files[i]).Name;
        if (fileName.EndsWith(".tre", StringComparison.OrdinalIgnoreCase))
        {
          fileName = fileName.Substring(0, fileName.Length - 4);
        }
        files[i] = fileName;

      }
      return files;

    }

    public void RenameTree(string treeName, string newTreeName)
    {
      // rename is implemented by a copy and a delete

      CopyReportTree(treeName, newTreeName);
      // Reached only if the copy did not throw; if the copy failed because the target file already
      // exists, the source tree stays in place.
      DeleteTree(treeName);

    }

    public void DeleteTree(string Name)
    {
      if (_useworkbookstorage)
      {
        DeleteTreeFromWorkbook(_wb, Name);
      }
      else
      {
        DeleteTreeFromFileStorage(Name);
      }
    }
  
    private void DeleteTreeFromWorkbook(object workbook, string Name)
    {
       
      if (!DoesTreeExist(Name))
      {
        throw new Exception(string.Format(LangResource.GetResValue("REPTREEDLL_ERRMSG_TREEFILE_NOTEXIST", "The tree {0} does not exist"), Name));
      }
      // The part is found by the id formed from BASE_ID, "|" and the tree name, matching the ids
      // that GetTreeNameListFromWorkbook filters on.
      dynamic part = modXLBI.GetCustomXMLPartForSerialisedXLBIObject(workbook, ReportTreeCustomXMLPartContainer.BASE_ID + "|" + Name);
      part.Delete();
    }
    private void DeleteTreeFromFileStorage(string Name)
    {
      // get the file we need to delete
      string treeFilePath = "";
      treeFilePath = GetTreeFilePathForTreeName(Name);

      // delete it
      if (System.IO.File.Exists(treeFilePath))
      {
        System.IO.File.Delete(treeFilePath);
      }
      else
      {
        throw new Exception (string.Format(LangResource.GetResValue("REPTREEDLL_ERRMSG_TREEFILE_NOTEXIST","The file {0} does not exist"),treeFilePath));
      }
    }

    public bool DoesTreeExist(string treeName)
    {
      string[] trees = TreeList();
      bool treeExists = false;
      foreach (string s in trees)
      {
        string compareTreeName = treeName;
        if (!_useworkbookstorage)
        {
          // In file mode the name is expanded to a full path, e.g. folder "C:\trees" and name
          // "Sales" give "C:\trees\Sales.tre", which is compared case-insensitively with each
          // GetFiles entry.
          compareTreeName = WrapPath(_treeFilesPath) + treeName + ".tre";
        }
        if (compareTreeName.ToUpper() == s.ToUpper())
        {
          treeExists = true; break;
        }

      }

      return treeExists;

    }
    private string GetTreeFilePathForTreeName(string treeName)
    {
      string result = WrapPath(_treeFilesPath);
      // With a null name, the result is only the folder path with its trailing separator.
      if ((treeName != null))
      {
        result = result + treeName;
        // The suffix test is case-sensitive: "Sales" becomes "Sales.tre", "Sales.tre" is left
        // alone, but "Sales.TRE" gains a second suffix.
        if ((!treeName.EndsWith(".tre")))
        {
          result = result + ".tre";
        }
      }
      return result;

    }

    public ReportTreeEntity CopyReportTree(string treeNameToCopyFrom, string treeNameToCopyTo)
    {
      ReportTreeEntity result = null;
      if (_useworkbookstorage)
      {
        // Loads the source, renames it in memory and saves it under the new name, leaving the
        // source part untouched.
        ReportTreeEntity fromEntity = new ReportTreeEntity(_wb, treeNameToCopyFrom);
        fromEntity.Name = treeNameToCopyTo;
        fromEntity.SaveToWorkbook(_wb, treeNameToCopyTo);
        result = fromEntity; // this is just the loaded/saved entity, the caller will be expecting a loaded entity.

      }
      else
      {
        string fromPath = GetTreeFilePathForTreeName(treeNameToCopyFrom);
        string toPath = GetTreeFilePathForTreeName(treeNameToCopyTo);
        if (System.IO.File.Exists(fromPath))
        {
          // File.Copy without the overwrite flag throws when the target file already exists; if
          // the source file is missing, nothing is copied and null is returned.
          System.IO.File.Copy(fromPath, toPath);
          // Now, we need to rename the entity. We do this by load and save via the Name property

          ReportTreeEntity fromEntity = new ReportTreeEntity(toPath);
          fromEntity.Name = treeNameToCopyTo;
          fromEntity.Save(toPath);
          result = fromEntity;
        }
      }

      return result;
    }

    public void SaveReportTree(ReportTreeEntity reportTree, string storageTreeName)
    {
      if (_useworkbookstorage)
      {
        // this saving differs in that it requires the tree name name it will be stored under.
        reportTree.SaveToWorkbook(_wb, storageTreeName);
      }
      else
      {
        // In file mode, storageTreeName becomes the file name via the same ".tre" rule used for
        // loading.
        reportTree.Save(GetTreeFilePathForTreeName(storageTreeName));
      }

    }

    private List<string> GetTreeNameListFromWorkbook(dynamic workbook)
    {
      List<string> result = new List<string>();
      // The collections are indexed from 1, as the loops here are written.
      for (int i = 1; i <= workbook.CustomXMLParts.Count; i++) {
          dynamic part = workbook.CustomXMLParts[i];
          if (part.DocumentElement.Attributes.Count > 0)
          {
              for (int c = 1; c <= part.DocumentElement.Attributes.Count; c++) {
                // Only the first attribute named ID (case-insensitive) is examined; the break
                // below stops the scan after it whether or not it matched.
                if (part.DocumentElement.Attributes[c].BaseName.ToString().ToUpper() == "ID")
                {
                   if (part.DocumentElement.Attributes[c].Text.ToString().ToUpper().StartsWith(ReportTreeCustomXMLPartContainer.BASE_ID.ToUpper()))
                    {
                     for (int a = 1; a <= part.DocumentElement.Attributes.Count; a++) {
                      // Every NAME attribute on a matching part is added, so a part with no NAME
                      // attribute adds nothing.
                      if (part.DocumentElement.Attributes[a].BaseName.ToString().ToUpper() == "NAME")
                      {
                        result.Add(part.DocumentElement.Attributes[a].Text);
                      }
                     }
                    }
                   break;
                }
              }
          }
      }
      return result;
    }

    private string WrapPath(string path)
    {
      // A null or empty path comes back unchanged, so tree paths built from it carry no folder
      // prefix.
      if (string.IsNullOrEmpty(path)) { return path; }

      string result = path;

      // we always require a wrapping separator of this machine, as Directory.GetFiles joins it
      if (!result.EndsWith(Path.DirectorySeparatorChar.ToString()))
      {
        result = result + Path.DirectorySeparatorChar;
      }

      return result;

    }



  }





  }
