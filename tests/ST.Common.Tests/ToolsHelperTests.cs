using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using ST.Common.ToolsHelper;
using Xunit;

namespace ST.Common.Tests
{
    public class ToolsHelperTests
    {
        private static string TempFile(string text)
        {
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            File.WriteAllText(path, text);
            return path;
        }

        [Fact]
        public void EncryptedFileDecryptsOnlyWithItsPassword()
        {
            string plain = TempFile("air conditioning project data");
            string secret = plain + ".enc", back = plain + ".dec";
            // Longer files already stand where the output goes; they are replaced, not overwritten in part.
            File.WriteAllText(secret, new string('x', 4096)); File.WriteAllText(back, new string('x', 4096));
            FileSecretHelper.EncryptFile(plain, secret, "pw");
            Assert.NotEqual(File.ReadAllBytes(plain), File.ReadAllBytes(secret));
            FileSecretHelper.DecryptFile(secret, back, "pw");
            Assert.Equal("air conditioning project data", File.ReadAllText(back));
            Assert.ThrowsAny<Exception>(() => FileSecretHelper.DecryptFile(secret, back + "2", "other"));
            // The keyless pair (DES under the helper's own key) round-trips as well, byte for byte (a BOM, bytes no text holds).
            File.WriteAllBytes(plain, new byte[] { 0xEF, 0xBB, 0xBF, 0x41, 0x80, 0xFF, 0x00 });
            FileSecretHelper.EncryptFile(plain, secret + "2");
            FileSecretHelper.DecryptFile(secret + "2", back + "3");
            Assert.Equal(File.ReadAllBytes(plain), File.ReadAllBytes(back + "3"));
            // It lets go of the encrypted file: that can be written again at once.
            FileSecretHelper.EncryptFile(plain, secret + "2");
        }

        [Fact]
        public void GeneratedKeysAreAsciiTextThatReadsBackWhole()
        {
            int unknown = 0;
            for (int i = 0; i < 16; i++)
            {
                string key = FileSecretHelper.GenerateKey();
                Assert.Equal(8, key.Length);
                Assert.Equal(key, Encoding.ASCII.GetString(Encoding.ASCII.GetBytes(key)));
                unknown += key.Split('?').Length - 1;
            }
            // A random byte above 127 must not turn into '?' (that was about 64 of the 128 characters).
            Assert.True(unknown < 16, unknown + " of 128 key characters are '?'");
        }

        [Theory]
        [InlineData("downloaded master data", null)]
        [InlineData("tiny", "Downloaded data is too small.")]
        public void DownloadWritesTheFileOrReportsAnError(string content, string expectedError)
        {
            string dest = TempFile("") + ".copy";
            string error = Download(new DownLoadFileHelper<int>("http://localhost:18640/data", dest), content);
            Assert.Equal(expectedError, error);
            Assert.Equal(expectedError == null, File.Exists(dest) && File.ReadAllText(dest) == content);
        }

        // Serves content once to the helper's download; gives the error it reports, if any.
        private static string Download(DownLoadFileHelper<int> helper, string content)
        {
            var done = new ManualResetEvent(false);
            string error = null;
            helper.DownloadCompleted = tag => done.Set();
            helper.DownloadError = (tag, message) => { error = message; done.Set(); };
            using (var listener = new HttpListener())
            {
                listener.Prefixes.Add("http://localhost:18640/");
                listener.Start();
                helper.StartDownload();
                HttpListenerContext context = listener.GetContext();
                byte[] body = Encoding.UTF8.GetBytes(content);
                context.Response.OutputStream.Write(body, 0, body.Length);
                context.Response.Close();
                Assert.True(done.WaitOne(10000));
            }
            return error;
        }

        // An encrypted download is kept only in encrypted form; DecryptFile0 gives it back in memory.
        [Fact]
        public void EncryptedDownloadDecryptsToTheData()
        {
            string dest = TempFile(new string('x', 4096)); // an earlier, longer download
            var helper = new DownLoadFileHelper<int>("http://localhost:18640/data", dest) { Isencrypt = true };
            Assert.Null(Download(helper, "downloaded master data"));
            Assert.DoesNotContain("master", File.ReadAllText(dest));
            // Also while the file is open for reading elsewhere.
            using (File.OpenRead(dest))
            using (var reader = new StreamReader(FileSecretHelper.DecryptFile0(dest, "CRYPTO_KEY_PLACEHOLDER")))
            {
                Assert.Equal("downloaded master data", reader.ReadToEnd());
            }
        }

        [Fact]
        public void AnimationStepsFromStartToEndThenCompletes()
        {
            var values = new List<double>();
            var done = new ManualResetEvent(false);
            var animation = new DoubleAnimation(0, 90, 120, value => values.Add(value)) { Completed = () => done.Set() };
            animation.BeginAnimation();
            Assert.True(done.WaitOne(5000));
            Assert.Equal(new double[] { 0, 30, 60, 90 }, values);
        }
    }
}
