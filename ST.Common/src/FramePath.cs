using System;

namespace ST.Common
{
    /// <summary>
    /// Folders of the running application.
    /// </summary>
    public class FramePath
    {
        /// <summary>
        /// The folder the application runs from, without a trailing separator, so that
        /// "/static/..." can be appended.
        /// </summary>
        public static readonly string Resource_AT_ApplicatonHomePath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\');
    }
}
