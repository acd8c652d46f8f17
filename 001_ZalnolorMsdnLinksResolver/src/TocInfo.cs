namespace Zalnolor.MsdnLinksResolver
{
    /// <summary>
    /// The TOC and the links document returned together for one subtree; either can be null.
    /// </summary>
    class TocInfo
    {
        public Toc toc;
        public Links usedLinks;

        public TocInfo(Toc toc, Links usedLinks)
        {
            this.toc = toc;
            this.usedLinks = usedLinks;
        }
    }
}
