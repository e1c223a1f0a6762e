/*
 * An exception type that carries only a message string.
 */
namespace ST.Common.ToolsHelper
{
    using System;

    public class CryptoHelpException : ApplicationException
    {
        public CryptoHelpException(string msg) : base(msg)
        {
        }
    }
}
