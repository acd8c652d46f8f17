using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.IO;
using System.Reflection;
using System.Web;


namespace Zalnolor.MsdnLinksResolver
{
    /// <summary>
    /// Walks the TOC from the class library root, keeps one link per assetid and writes them out.
    /// </summary>
    class LinkResolver
    {
        //////////////////////////////////////////////////////////////////////////
        /// Privates.
        /// 
        // List of all links from MSDN.

        private Dictionary<string, Link> allLinksByAssetId;
        // TOC parser.
        private MtpsServiceHelper helper;

        //////////////////////////////////////////////////////////////////////////
        /// Constructors.
        /// 
        public LinkResolver()
        {
        
            allLinksByAssetId = new Dictionary<string, Link>();
            helper = new MtpsServiceHelper();
        }

        //////////////////////////////////////////////////////////////////////////
        /// Publics.
        /// 
        public void ResolveAll()
        {
            // Get the root navigation key for .NET Framework Class Library
            // so we can use Toc subTree.
            var navigationKey = helper.getClassLibraryRootNavigationKey();
            // Resolve links from the whole .NET Framework Clas Library. 
            resolveTocSubTree(navigationKey.contentId, navigationKey.locale, navigationKey.version);
            // Write them to a text file.
            writeLinks();
        }

        //////////////////////////////////////////////////////////////////////////
        /// Privates.
        /// 

        // Recursive TOC traversal.
        private void resolveTocSubTree(string subTreeId, string locale, string version)
        {
            // Get TOC and links.
            var tocInfo = helper.GetToc(subTreeId, locale, version);

            // Process used links.
            if (tocInfo.usedLinks != null && tocInfo.usedLinks.links != null)
            {
                // usedLinks can be present with a null links array, which is skipped.
                foreach (var usedLink in tocInfo.usedLinks.links)
                    addLink(usedLink);
            }


            // Process TOC subtrees recursively.
            if (tocInfo.toc != null && tocInfo.toc.Children != null)
            {
                // Depth follows the TOC; every subtree costs one web service call.
                foreach (var tocItem in tocInfo.toc.Children)
                {
                    // Only nodes pointing to a subtree are followed; leaf topics contribute
                    // through the parent's links document.
                    if (!string.IsNullOrEmpty(tocItem.SubTree))
                        resolveTocSubTree(tocItem.SubTree, tocItem.SubTreeLocale, tocItem.SubTreeVersion);
                }
            }
        }

        // Adds link to collection, manages duplicites and filters out non-existing links. 
        private void addLink(Link link)
        {
            // Empty assetids are dropped before any string work, which needs at least two
            // characters below.
            if (string.IsNullOrEmpty(link.assetid))
            {
                // Throw away link without assetid.
                return;
            }

            // Decode the assetid from URL encoding (can contain '~' characters that are encoded).
            link.assetid = HttpUtility.UrlDecode(link.assetid);

            // Make it lowercase.
            link.assetid = link.assetid.ToLower();

            // Strip any prefix as we onlre interested in the id.
            // Sometimes it contains a 'assetid:' prefix, remove it.
            if (link.assetid.StartsWith("assetid:"))
                link.assetid = link.assetid.Substring("assetid:".Length);

            // Throw away assetids that doesnt startwith assetid type prefixes.
            string p = link.assetid.Substring(0, 2);
            // Non-short-circuit & is used, but every operand is a plain comparison so the result
            // is the same. Only member-type prefixes and "overload:" are kept.
            if (// Get type prefixes from:
                // https://msdn.microsoft.com/en-us/library/ms174386.aspx
                p != "n:" &
                p != "t:" &
                p != "m:" &
                p != "p:" &
                p != "e:" &
                p != "f:" &
                // Other valid prefixes.
                !link.assetid.StartsWith("overload:"))
            {
                // An assetid shorter than two characters after stripping throws in Substring above
                // rather than reaching here.
                return;
            }


            // Add if not already added.
            if (!allLinksByAssetId.ContainsKey(link.assetid))
                allLinksByAssetId.Add(link.assetid, link);
            // When duplicated links then ignore.
        }

        // Writes all resolved links to the text file.
        private void writeLinks()
        {
            // Get application folder.
            string appPath = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // Full path of output file. Make .net backup file name.
            string linksFilePath = System.IO.Path.Combine(appPath, "MsdnLinks.txt");
            // The backup sits next to the output and is removed after a successful write, so at
            // most one old copy exists.
            string linksFileBackup = linksFilePath + ".bak";
            // Full path of the output file for all lib. Make .net backup file name.
            string linksFilePathLib = System.IO.Path.Combine(appPath, "MsdnLinksAll.txt");
            string linksFileBackupLib = linksFilePathLib + ".bak";

            // Any failure from here restores the backups over the partly written outputs.
            try
            {
                Console.WriteLine("Total API topics: " + allLinksByAssetId.Count);
                // Delete backup files.
                if (System.IO.File.Exists(linksFileBackup))
                    System.IO.File.Delete(linksFileBackup);
                // Backup old files.
                if (System.IO.File.Exists(linksFilePath))
                    System.IO.File.Copy(linksFilePath, linksFileBackup, true);
                // Delete backup files lib.
                if (System.IO.File.Exists(linksFileBackupLib))
                    System.IO.File.Delete(linksFileBackupLib);
                // Backup old files lib.
                if (System.IO.File.Exists(linksFilePathLib))
                    System.IO.File.Copy(linksFilePathLib, linksFileBackupLib, true);
                // Open files.
                var swLinks = System.IO.File.CreateText(linksFilePath);
                var swLinksLib = System.IO.File.CreateText(linksFilePathLib);
                // Counts links written to the first file, meaning those whose alias check failed.
                int badAliasCount = 0;
                // Write all links.
                foreach (var link in allLinksByAssetId)
                {
                    Link l = link.Value;
                    // The first file lists only links failing the alias check; the second lists
                    // all.
                    if (!l.hasCorrectAlias())
                    {
                        //  Log only 'bad' links.
                        swLinks.WriteLine(l.assetid + "=" + l.contentid);
                        badAliasCount += 1;
                    }
                    // All links.
                    swLinksLib.WriteLine(l.assetid + "=" + l.contentid + "=" + l.contentalias);
                }
                // Close files.
                swLinks.Close();
                // If writing throws before this, the writers stay open and the restoring Move can
                // fail because the target already exists.
                swLinksLib.Close();
                // Delete backup files.
                if (System.IO.File.Exists(linksFileBackup))
                    System.IO.File.Delete(linksFileBackup);
                // Delete backup files lib.
                if (System.IO.File.Exists(linksFileBackupLib))
                    System.IO.File.Delete(linksFileBackupLib);
                // Reached only on success; a failure prints the exception instead.
                Console.WriteLine("API topics without correct alias: " + badAliasCount);
            }
            catch (Exception ex)
            {
                Console.WriteLine("ERROR: " + ex.ToString());
                // Restore backup files.
                if (System.IO.File.Exists(linksFileBackup))
                    System.IO.File.Move(linksFileBackup, linksFilePath);
                // Restore backup files lib.
                if (System.IO.File.Exists(linksFileBackupLib))
                    System.IO.File.Move(linksFileBackupLib, linksFilePathLib);
            }
        }

        // Only for debug purposes - reads generated links into memory.
        private void readAllLinks()
        {
            // Get application folder.
            string appPath = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // Full path of output file for lib.
            string linksFilePathLib = System.IO.Path.Combine(appPath, "MsdnLinksAll.txt");

            try
            {
                // Replaces everything in memory with the file contents.
                allLinksByAssetId.Clear();
                var srLib = System.IO.File.OpenText(linksFilePathLib);
                while (!srLib.EndOfStream)
                {
                    var lineLib = srLib.ReadLine();
                    // Lines have the form assetid=contentid[=alias]; a line without '=' throws on
                    // the second index and ends the read.
                    string[] linkArray = lineLib.Split('=');
                    var linkLib = new Link();
                    linkLib.assetid = linkArray[0];
                    linkLib.contentid = linkArray[1];
                    // Alias is optional because a null alias is written as an empty field.
                    if (linkArray.Length > 2)
                        linkLib.contentalias = linkArray[2];
                    // Rewrites existing values.
                    allLinksByAssetId[linkLib.assetid] = linkLib;
                }
                srLib.Close();
            }
            catch (Exception ex)
            {
                Console.WriteLine("ERROR: " + ex.ToString());
            }
        }
    }
}
