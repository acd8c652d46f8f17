using System;

namespace Zalnolor.MsdnLinksResolver
{
    /// <summary>
    /// An error reported by, or a bad answer from, the MTPS web service.
    /// </summary>
    public class MtpsClientException : Exception
    {
        public MtpsClientException(string message) : base(message)
        {
        }

        public MtpsClientException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
