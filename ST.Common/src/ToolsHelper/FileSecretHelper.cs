using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Runtime.InteropServices;

namespace ST.Common.ToolsHelper
{
    public class FileSecretHelper
    {
        [DllImport("KERNEL32.DLL", EntryPoint = "RtlZeroMemory")]
        public static extern bool ZeroMemory(IntPtr Destination, int Length);

        static private bool CheckByteArrays(byte[] b1, byte[] b2)
        {
            if (b1.Length == b2.Length)
            {
                for (int i = 0; i < b1.Length; ++i)
                {
                    if (b1[i] != b2[i])
                        return false;
                }
                return true;
            }
            else
                return false;
        }

        public static string GenerateKey()
        {
            DESCryptoServiceProvider desCrypto =
                                    (DESCryptoServiceProvider)DESCryptoServiceProvider.Create();
            return ASCIIEncoding.ASCII.GetString(desCrypto.Key.Select(b => (byte)(b & 0x7F)).ToArray());
        }

        public static void EncryptFile(string sInputFilename,
                                        string sOutputFilename)
        {
            FileStream fsInput = new FileStream(sInputFilename,
                                            FileMode.Open,
                                            FileAccess.Read);

            FileStream fsEncrypted = new FileStream(sOutputFilename,
                                            FileMode.Create,
                                            FileAccess.Write);
            DESCryptoServiceProvider DES = new DESCryptoServiceProvider();
            DES.Key = ASCIIEncoding.ASCII.GetBytes(sSecretKey);
            DES.IV = ASCIIEncoding.ASCII.GetBytes(sSecretKey);
            ICryptoTransform desencrypt = DES.CreateEncryptor();
            CryptoStream cryptostream = new CryptoStream(fsEncrypted,
                                                        desencrypt,
                                                        CryptoStreamMode.Write);

            byte[] bytearrayinput = new byte[fsInput.Length];
            fsInput.Read(bytearrayinput, 0, bytearrayinput.Length);
            cryptostream.Write(bytearrayinput, 0, bytearrayinput.Length);
            cryptostream.Flush();
            fsInput.Flush();
            fsEncrypted.Flush();
            cryptostream.Close();
            fsInput.Close();
            fsEncrypted.Close();

        }

        public static void DecryptFile(string sInputFilename,
        string sOutputFilename)
        {
            DESCryptoServiceProvider DES = new DESCryptoServiceProvider();
            //A 64 bit key and IV is required for this provider.
            //Set secret key For DES algorithm.
            DES.Key = ASCIIEncoding.ASCII.GetBytes(sSecretKey);
            //Set initialization vector.
            DES.IV = ASCIIEncoding.ASCII.GetBytes(sSecretKey);

            //Create a file stream to read the encrypted file back.
            FileStream fsread = new FileStream(sInputFilename,
                                               FileMode.Open,
                                               FileAccess.Read);
            //Create a DES decryptor from the DES instance.
            ICryptoTransform desdecrypt = DES.CreateDecryptor();
            //Create crypto stream set to read and do a 
            //DES decryption transform on incoming bytes.
            CryptoStream cryptostreamDecr = new CryptoStream(fsread,
            desdecrypt,
            CryptoStreamMode.Read);
            //Write the contents of the decrypted file.
            FileStream fsDecrypted = File.Create(sOutputFilename);
            cryptostreamDecr.CopyTo(fsDecrypted);
            fsDecrypted.Flush();
            fsDecrypted.Close();
            cryptostreamDecr.Close();
        }

        private static readonly object LockObject = new object();

        /// <summary> 
        ///Encrypt the file using Rijndael (i.e. AES as of the end of 2007) 
        ///password - password to encrypt under. 
        ///inFile - name of the input file 
        ///outFile - name of the output file 
        ///</summary> 
        public static void EncryptFile(string inFile, string outFile,
            string password = "PASSWORD_PLACEHOLDER")
        {
            using (FileStream fin = File.OpenRead(inFile),
            fout = File.Create(outFile))
            {
                long lSize = fin.Length; // 输入字节
                int size = (int)lSize;
                byte[] bytes = new byte[2048];
                int read = -1;
                int value = 0;
                byte[] Salt;
                byte[] IV;
                // Generate a peudo random Initialisation Vector and Rijndael Key Salt
                IV = GenerateRandomBytes(16);
                Salt = GenerateRandomBytes(16);
                // Create an Encryptor from the Key and Salt.
                // The Initialisation Vector is separated from the output file and can be made known without
                // load on the safety of the password, Rijndael's salting protects against dictionary attacks.
                SymmetricAlgorithm Rijndael = CreateRijndael(password, Salt);
                Rijndael.IV = IV;


                // Write the IV to the output file.
                fout.Write(IV, 0, IV.Length);
                // Write the salt to the output file.
                fout.Write(Salt, 0, Salt.Length);

                // Hash of the plaintext
                HashAlgorithm hasher = SHA256.Create();

                using (CryptoStream encryptor =
                    new CryptoStream(fout, Rijndael.CreateEncryptor(), CryptoStreamMode.Write))
                using (CryptoStream cs = new CryptoStream(Stream.Null, hasher, CryptoStreamMode.Write))
                {
                    // Write the original fileLength into the encryption stream
                    BinaryWriter bw = new BinaryWriter(encryptor);
                    bw.Write((long)lSize);
                    // Writ guard - A marker whether the password was correct or not.
                    bw.Write(18158797384510146255ul);

                    // Now write all data.
                    while ((read = fin.Read(bytes, 0, bytes.Length)) != 0)
                    {
                        encryptor.Write(bytes, 0, read);
                        cs.Write(bytes, 0, read);
                        value += read;
                    }
                    cs.Flush();
                    cs.Close();

                    // Write final Hash
                    byte[] hash = hasher.Hash;
                    encryptor.Write(hash, 0, hash.Length);
                    encryptor.Flush();
                    encryptor.Close();
                }
            }
        }

        /// <summary> 
        ///Encrypt the file using Rijndael (i.e. AES as of the end of 2007) 
        ///password - password to encrypt under. 
        ///inFile - name of the input file 
        ///outFile - name of the output file 
        ///</summary> 
        public static void EncryptFileBybt(MemoryStream inFile, string outFile, string password = "PASSWORD_PLACEHOLDER")
        {
            lock (LockObject)
                using (FileStream fout = new FileStream(outFile, FileMode.Create))
                {

                    long lSize = inFile.Length; // 输入字节
                    int size = (int)lSize;
                    byte[] bytes = new byte[2048];
                    int read = -1;
                    int value = 0;
                    byte[] Salt;
                    byte[] IV;
                    // Generate a peudo random Initialisation Vector and Rijndael Key Salt
                    IV = GenerateRandomBytes(16);
                    Salt = GenerateRandomBytes(16);
                    // Create an Encryptor from the Key and Salt.
                    // The Initialisation Vector is separated from the output file and can be made known without
                    // load on the safety of the password, Rijndael's salting protects against dictionary attacks.
                    SymmetricAlgorithm Rijndael = CreateRijndael(password, Salt);
                    Rijndael.IV = IV;

                    // Write the IV to the output file.
                    fout.Write(IV, 0, IV.Length);
                    // Write the salt to the output file.
                    fout.Write(Salt, 0, Salt.Length);

                    // Hash of the plaintext
                    HashAlgorithm hasher = SHA256.Create();

                    using (CryptoStream encryptor =
                        new CryptoStream(fout, Rijndael.CreateEncryptor(), CryptoStreamMode.Write))
                    using (CryptoStream cs = new CryptoStream(Stream.Null, hasher, CryptoStreamMode.Write))
                    {
                        // Write the original fileLength into the encryption stream
                        BinaryWriter bw = new BinaryWriter(encryptor);
                        bw.Write((long)lSize);
                        // Writ guard - A marker whether the password was correct or not.
                        bw.Write(18158797384510146255ul);

                        // Now write all data.
                        while ((read = inFile.Read(bytes, 0, bytes.Length)) != 0)
                        {
                            encryptor.Write(bytes, 0, read);
                            cs.Write(bytes, 0, read);
                            value += read;
                        }
                        cs.Flush();
                        cs.Close();
                        inFile.Close();
                        inFile.Dispose();
                        // Write final Hash
                        byte[] hash = hasher.Hash;
                        encryptor.Write(hash, 0, hash.Length);
                        encryptor.Flush();
                        encryptor.Close();
                    }
                }
        }

        // Generate a random byte array of size <count>
        private static byte[] GenerateRandomBytes(int count)
        {
            byte[] bytes = new byte[count];
            rand.GetBytes(bytes);
            return bytes;
        }

        // Create and setup a Rijndael cryptography container
        private static SymmetricAlgorithm CreateRijndael(string password, byte[] salt)
        {
            PasswordDeriveBytes deriveBytes = new PasswordDeriveBytes(password, salt, "SHA256", 1000);
            SymmetricAlgorithm rijndael = Rijndael.Create();
            rijndael.KeySize = 256;
            rijndael.Key = deriveBytes.GetBytes(32);
            rijndael.Padding = PaddingMode.PKCS7;
            return rijndael;
        }
        //***************
        //方法:DecryptFile
        //功能:解密文件
        //参数:inFile:输入文件、outFile:输出文件、password:密码
        //返回值:无
        //***************
        /// <summary> 
        ///Decrypt the file using Rijndael (i.e. AES as of the end of 2007) 
        ///inFile - name of the input file 
        ///outFile - name of the output file 
        ///password - password the file was encrypted under, is not stored anywhere in the encrypted file 
        ///</summary> 
        public static void DecryptFile(string inFile, string outFile, string password = "PASSWORD_PLACEHOLDER")
        {
            using (FileStream fin = File.OpenRead(inFile),
            fout = File.Create(outFile))
            {
                int size = (int)fin.Length;
                byte[] bytes = new byte[2048];
                int read = -1;
                int value = 0;
                int outValue = 0;
                byte[] Salt;
                byte[] IV;
                IV = new byte[16];
                fin.Read(IV, 0, 16);
                Salt = new byte[16];
                fin.Read(Salt, 0, 16);
                SymmetricAlgorithm rijndael = CreateRijndael(password, Salt);
                rijndael.IV = IV;
                value = 32; // read the IV and Salt already
                long lSize = -1; // The filesize in Bytes (at the encryption time)
                HashAlgorithm hasher = SHA256.Create();
                using (CryptoStream cryptor =
                    new CryptoStream(fin, rijndael.CreateDecryptor(), CryptoStreamMode.Read))
                using (CryptoStream cs = new CryptoStream(Stream.Null, hasher, CryptoStreamMode.Write))
                {
                    BinaryReader br = new BinaryReader(cryptor);

                    // Read in the size of the current file
                    lSize = br.ReadInt64();
                    // load and test the guard value
                    ulong guard = br.ReadUInt64();
                    if (18158797384510146255ul != guard)
                        throw new CryptoHelpException("Corrupt file or wrong password.");

                    long numBlocks = lSize / 2048;
                    long restBytes = lSize % 2048;

                    for (int i = 0; i < numBlocks; ++i)
                    {
                        read = cryptor.Read(bytes, 0, bytes.Length);
                        fout.Write(bytes, 0, read);
                        cs.Write(bytes, 0, read);
                        value += read;
                        outValue += read;
                    }
                    if (restBytes > 0)
                    {
                        read = cryptor.Read(bytes, 0, (int)restBytes);
                        fout.Write(bytes, 0, read);
                        cs.Write(bytes, 0, read);
                        value += read;
                        outValue += read;
                    }

                    cs.Flush();
                    cs.Close();
                    fout.Flush();
                    fout.Close();
                    // Get the Hash
                    byte[] curHash = hasher.Hash;
                    byte[] savedHash = new byte[hasher.HashSize / 8];
                    read = cryptor.Read(savedHash, 0, savedHash.Length);
                    // Test Hashes of the plaintext.
                    if (savedHash.Length != read || !CheckByteArrays(savedHash, curHash))
                        throw new CryptoHelpException("Corrupt file or wrong password.");
                }
                // Test file length
                if (outValue != lSize)
                    throw new CryptoHelpException("File length verification failed.");
            }
        }

        /// <summary> 
        /// 解密成 stream 变比保存为中间文件
        ///Decrypt the file using Rijndael (i.e. AES as of the end of 2007) 
        ///inFile - name of the input file 
        ///password - password the file was encrypted under, is not stored anywhere in the encrypted file 
        ///</summary> 
        public static Stream DecryptFile0(string inFile, string password = "PASSWORD_PLACEHOLDER")
        {
            MemoryStream msMsg = new MemoryStream();
            using (FileStream fin = new FileStream(inFile, FileMode.Open, FileAccess.Read))
            {
                int size = (int)fin.Length;
                byte[] bytes = new byte[2048];
                int read = -1;
                int value = 0;
                int outValue = 0;
                byte[] Salt;
                byte[] IV;
                IV = new byte[16];
                fin.Read(IV, 0, 16);
                Salt = new byte[16];
                fin.Read(Salt, 0, 16);
                SymmetricAlgorithm rijndael = CreateRijndael(password, Salt);
                rijndael.IV = IV;
                value = 32; // read the IV and Salt already

                long lSize = -1; // The filesize in Bytes (at the encryption time)
                HashAlgorithm hasher = SHA256.Create();
                using (CryptoStream cryptor =
                    new CryptoStream(fin, rijndael.CreateDecryptor(), CryptoStreamMode.Read))
                using (CryptoStream cs = new CryptoStream(Stream.Null, hasher, CryptoStreamMode.Write))
                {
                    BinaryReader br = new BinaryReader(cryptor);

                    // Read in the size of the current file
                    lSize = br.ReadInt64();
                    // load and test the guard value
                    ulong guard = br.ReadUInt64();
                    if (18158797384510146255ul != guard)
                        throw new CryptoHelpException("Corrupt file or wrong password.");

                    long numBlocks = lSize / 2048;
                    long restBytes = lSize % 2048;

                    for (int i = 0; i < numBlocks; ++i)
                    {
                        read = cryptor.Read(bytes, 0, bytes.Length);
                        msMsg.Write(bytes, 0, read);
                        cs.Write(bytes, 0, read);
                        value += read;
                        outValue += read;
                    }
                    if (restBytes > 0)
                    {
                        read = cryptor.Read(bytes, 0, (int)restBytes);
                        msMsg.Write(bytes, 0, read);
                        cs.Write(bytes, 0, read);
                        value += read;
                        outValue += read;
                    }

                    cs.Flush();
                    cs.Close();
                    msMsg.Flush();
                    // Get the Hash
                    byte[] curHash = hasher.Hash;
                    byte[] savedHash = new byte[hasher.HashSize / 8];
                    read = cryptor.Read(savedHash, 0, savedHash.Length);
                    // Test Hashes of the plaintext.
                    if (savedHash.Length != read || !CheckByteArrays(savedHash, curHash))
                        throw new CryptoHelpException("Corrupt file or wrong password.");
                }
                // Test file length
                if (outValue != lSize)
                    throw new CryptoHelpException("File length verification failed.");

                msMsg.Position = 0;
                return msMsg;
            }
        }

        private static string sSecretKey = "CHANGEME";
        private static RandomNumberGenerator rand = new RNGCryptoServiceProvider();
    }

}
