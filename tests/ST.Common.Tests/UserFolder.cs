using System;
using System.IO;

namespace ST.Common.Tests
{
    /// <summary>
    /// Points HOME at a new temporary folder for one test; Mono reads LocalApplicationData from
    /// XDG_DATA_HOME first and keeps the HOME it started with, so that is set too.
    /// </summary>
    internal sealed class UserFolder : IDisposable
    {
        private readonly string _oldHome = Environment.GetEnvironmentVariable("HOME");
        private readonly string _oldXdg = Environment.GetEnvironmentVariable("XDG_DATA_HOME");

        public UserFolder()
        {
            Root = Path.Combine(Path.GetTempPath(), "stc-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Root);
            Environment.SetEnvironmentVariable("HOME", Root);
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Root, ".local", "share"));
        }

        public string Root { get; }

        /// <summary>
        /// The user data folder as the readers in MultiLanguageUtility and VALVIRIO.SystemDrawing.Model build it.
        /// </summary>
        public string UserDatas
        {
            get
            {
                return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                    "Contoso Climate", "SelectionTool", "UserDatas");
            }
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("HOME", _oldHome);
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", _oldXdg);
            Directory.Delete(Root, true);
        }
    }
}
