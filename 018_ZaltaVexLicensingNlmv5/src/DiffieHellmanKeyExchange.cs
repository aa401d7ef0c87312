/*
 * Performs a Diffie-Hellman key agreement through the Windows CryptoAPI. GenerateExchangeData
 * produces the group parameters as one array holding the prime and then the generator. The
 * constructor builds an ephemeral private key over those parameters. GetPublicKey exports the
 * local public key, and DeriveSessionKey imports another party's public key blob against the local
 * key and returns the raw bytes of the agreed key. The provider, local key and session key handles
 * are native and are released by Dispose or the finalizer. Every native call is checked by
 * CheckResult, which throws on failure.
 */
namespace ZaltaVex.Licensing.Nlm.v5
{
    using System;
    using System.ComponentModel;
    using System.Resources;
    using System.Runtime.ConstrainedExecution;
    using System.Runtime.InteropServices;
    using System.Security;
    using System.Security.Cryptography;
    using System.Security.Permissions;

    [SecuritySafeCritical, EditorBrowsable(EditorBrowsableState.Never)]
    public class DiffieHellmanKeyExchange : IDisposable
    {
        internal const uint TripleDesAlgorithmId = 0x6603;
        internal const uint DhEphemeralAlgorithmId = 0xaa02;
        internal const uint Rc4AlgorithmId = 0x6801;
        internal const string ContainerName = "DLX_NLM_3";
        internal const uint ExportableFlag = 1;
        internal const uint NewKeySetFlag = 8;
        internal const uint PrecomputeFlag = 0x40;
        internal const uint CryptVerifyContextFlag = 0xf0000000;
        internal const uint KeyAlgorithmParam = 7;
        internal const uint ExchangeDataParamB = 12;
        internal const uint PrimeParam = 11;
        internal const uint FinalizeKeyParam = 14;
        internal const string ProviderName = "Microsoft Enhanced DSS and Diffie-Hellman Cryptographic Provider";
        internal const uint HashAlgorithmFlag = 8;
        internal const uint ProviderType = 13;
        internal const uint PublicKeyBlobType = 6;
        /// <summary>
        /// Native handles owned by this instance; zero means not held, and Dispose resets each
        /// handle to zero after releasing it.
        /// </summary>
        internal IntPtr ProviderHandle;
        internal IntPtr LocalKeyHandle;
        internal IntPtr SessionKeyHandle;

        /// <summary>
        /// Expects the prime followed by the generator, each taking exactly half of exchangeData,
        /// so an odd length drops the last byte. For a 128-byte array, bytes 0–63 become the prime
        /// and bytes 64–127 the generator.
        /// </summary>
        public DiffieHellmanKeyExchange(byte[] exchangeData)
        {
            this.ProviderHandle = IntPtr.Zero;
            this.LocalKeyHandle = IntPtr.Zero;
            this.SessionKeyHandle = IntPtr.Zero;
            if (exchangeData == null)
            {
                throw new ArgumentNullException("exchangeData");
            }
            // Acquiring with the CryptVerifyContextFlag value opens no named key container, so the
            // private key generated below exists only under this provider handle.
            CheckResult(CryptAcquireContext(out this.ProviderHandle, null, ProviderName, 13, 0xf0000000));
            byte[] dst = new byte[exchangeData.Length / 2];
            byte[] buffer2 = new byte[exchangeData.Length / 2];
            Buffer.BlockCopy(exchangeData, 0, dst, 0, dst.Length);
            Buffer.BlockCopy(exchangeData, dst.Length, buffer2, 0, buffer2.Length);
            // The key length in bits goes in the upper 16 bits of the flags, with ExportableFlag
            // and PrecomputeFlag below it: a 64-byte prime gives 512 << 16 | 0x41 = 0x02000041.
            // Precompute defers creating the key until the parameters are set.
            CheckResult(CryptGenKey(this.ProviderHandle, 0xaa02, (uint) (((dst.Length * 8) << 0x10) | 1 | 0x40), out this.LocalKeyHandle));
            // Each parameter is passed through a PinnedBuffer descriptor, which the finally block
            // frees even when the call throws.
            PinnedBuffer primeBuffer = new PinnedBuffer(dst);
            try
            {
                CheckResult(CryptSetKeyParam(this.LocalKeyHandle, 11, primeBuffer.GetBufferAddress(), 0));
            }
            finally
            {
                if (primeBuffer != null)
                {
                    primeBuffer.Dispose();
                }
            }
            PinnedBuffer generatorBuffer = new PinnedBuffer(buffer2);
            try
            {
                CheckResult(CryptSetKeyParam(this.LocalKeyHandle, 12, generatorBuffer.GetBufferAddress(), 0));
            }
            finally
            {
                if (generatorBuffer != null)
                {
                    generatorBuffer.Dispose();
                }
            }
            // Setting param 14 (FinalizeKeyParam) with no data makes the provider compute the
            // private key from the prime and generator set above.
            CheckResult(CryptSetKeyParam(this.LocalKeyHandle, 14, IntPtr.Zero, 0));
        }

        [return: MarshalAs(UnmanagedType.Bool)]
        [DllImport("advapi32", EntryPoint="CryptAcquireContext", CharSet=CharSet.Auto, SetLastError=true)]
        private static extern bool CryptAcquireContext(out IntPtr p0, string p1, string p2, uint p3, uint p4);
        [return: MarshalAs(UnmanagedType.Bool)]
        [DllImport("advapi32", EntryPoint="CryptDestroyKey", CharSet=CharSet.Auto, SetLastError=true)]
        private static extern bool CryptDestroyKey(IntPtr p0);
        [return: MarshalAs(UnmanagedType.Bool)]
        [DllImport("advapi32", EntryPoint="CryptExportKey", CharSet=CharSet.Auto, SetLastError=true)]
        private static extern bool CryptExportKey(IntPtr p0, IntPtr p1, uint p2, uint p3, byte[] p4, ref int p5);
        [return: MarshalAs(UnmanagedType.Bool)]
        [DllImport("advapi32", EntryPoint="CryptGenKey", CharSet=CharSet.Auto, SetLastError=true)]
        private static extern bool CryptGenKey(IntPtr p0, uint p1, uint p2, out IntPtr p3);
        [return: MarshalAs(UnmanagedType.Bool)]
        [DllImport("advapi32", EntryPoint="CryptGetKeyParam", CharSet=CharSet.Auto, SetLastError=true)]
        private static extern bool CryptGetKeyParam(IntPtr p0, uint p1, byte[] p2, ref int p3, uint p4);
        [return: MarshalAs(UnmanagedType.Bool)]
        [DllImport("advapi32", EntryPoint="CryptImportKey", CharSet=CharSet.Auto, SetLastError=true)]
        private static extern bool CryptImportKey(IntPtr p0, byte[] p1, int p2, IntPtr p3, uint p4, out IntPtr p5);
        [return: MarshalAs(UnmanagedType.Bool)]
        [DllImport("advapi32", EntryPoint="CryptReleaseContext", CharSet=CharSet.Auto, SetLastError=true)]
        private static extern bool CryptReleaseContext(IntPtr p0, uint p1);
        [return: MarshalAs(UnmanagedType.Bool)]
        [DllImport("advapi32", EntryPoint="CryptSetKeyParam", CharSet=CharSet.Auto, SetLastError=true)]
        private static extern bool CryptSetKeyParam(IntPtr p0, uint p1, IntPtr p2, uint p3);
        [return: MarshalAs(UnmanagedType.Bool)]
        [DllImport("advapi32", EntryPoint="CryptSetKeyParam", CharSet=CharSet.Auto, SetLastError=true)]
        private static extern bool CryptSetKeyParam(IntPtr p0, uint p1, byte[] p2, uint p3);
        /// <summary>
        /// Releases the same native handles as Dispose when the object is collected without being
        /// disposed.
        /// </summary>
        ~DiffieHellmanKeyExchange()
        {
            this.Dispose(false);
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Handles are released only while ProviderHandle is non-zero, and each one is zeroed
        /// afterwards, so a second call does nothing.
        /// </summary>
        public void Dispose(bool disposing)
        {
            if (this.ProviderHandle != IntPtr.Zero)
            {
                CryptReleaseContext(this.ProviderHandle, 0);
                this.ProviderHandle = IntPtr.Zero;
                if (this.LocalKeyHandle != IntPtr.Zero)
                {
                    CryptDestroyKey(this.LocalKeyHandle);
                    this.LocalKeyHandle = IntPtr.Zero;
                }
                if (this.SessionKeyHandle != IntPtr.Zero)
                {
                    CryptDestroyKey(this.SessionKeyHandle);
                    this.SessionKeyHandle = IntPtr.Zero;
                }
            }
        }

        public static byte[] GenerateExchangeData()
        {
            return GenerateExchangeData(0x200);
        }

        /// <summary>
        /// Opens the named key container and creates it with NewKeySetFlag only when opening fails
        /// with that one specific error; any other failure throws. A fresh key is generated just to
        /// read its prime and generator, and the key and context are released in finally.
        /// </summary>
        public static byte[] GenerateExchangeData(int keyBitSize)
        {
            IntPtr ptr;
            IntPtr ptr2 = IntPtr.Zero;
            if (!CryptAcquireContext(out ptr, ContainerName, ProviderName, 13, 0))
            {
                CheckResult(Marshal.GetLastWin32Error() == unchecked((int) 0x80090016));
                CheckResult(CryptAcquireContext(out ptr, ContainerName, ProviderName, 13, 8));
            }
            try
            {
                CheckResult(CryptGenKey(ptr, 0xaa02, 1, out ptr2));
                int pdbLen = 0;
                // Each parameter is read twice: first with a null buffer to learn its size, then
                // into a buffer of that size.
                CheckResult(CryptGetKeyParam(ptr2, 11, null, ref pdbLen, 0));
                byte[] dst = new byte[pdbLen];
                CheckResult(CryptGetKeyParam(ptr2, 11, dst, ref pdbLen, 0));
                pdbLen = 0;
                CheckResult(CryptGetKeyParam(ptr2, 12, null, ref pdbLen, 0));
                byte[] buffer2 = new byte[pdbLen];
                CheckResult(CryptGetKeyParam(ptr2, 12, buffer2, ref pdbLen, 0));
                // The result is twice the prime's length so the constructor can split it evenly; a
                // 64-byte prime and a 64-byte generator give a 128-byte array.
                byte[] src = new byte[dst.Length * 2];
                Buffer.BlockCopy(dst, 0, src, 0, dst.Length);
                Buffer.BlockCopy(buffer2, 0, src, dst.Length, buffer2.Length);
                return src;
            }
            finally
            {
                if (ptr2 != IntPtr.Zero)
                {
                    CryptDestroyKey(ptr2);
                }
                if (ptr != IntPtr.Zero)
                {
                    CryptReleaseContext(ptr, 0);
                }
            }
        }

        /// <summary>
        /// Exports the local public key as a PublicKeyBlobType blob, using the same size query
        /// followed by a fill; this is the blob form that CryptImportKey receives in
        /// DeriveSessionKey.
        /// </summary>
        public byte[] GetPublicKey()
        {
            int pdbLen = 0;
            byte[] pbBlob = null;
            CheckResult(CryptExportKey(this.LocalKeyHandle, IntPtr.Zero, 6, 0, pbBlob, ref pdbLen));
            pbBlob = new byte[pdbLen];
            CheckResult(CryptExportKey(this.LocalKeyHandle, IntPtr.Zero, 6, 0, pbBlob, ref pdbLen));
            return pbBlob;
        }

        public byte[] DeriveSessionKey(byte[] publicKey)
        {
            return this.DeriveSessionKey(publicKey, null);
        }

        /// <summary>
        /// Importing the other party's public blob against the local private key puts the agreed
        /// key in SessionKeyHandle. Any earlier session key is destroyed first, so repeated calls
        /// do not leak a handle.
        /// </summary>
        public byte[] DeriveSessionKey(byte[] publicKey, string algorithm)
        {
            if (publicKey == null)
            {
                throw new ArgumentNullException("publicKey");
            }
            if (this.SessionKeyHandle != IntPtr.Zero)
            {
                CryptDestroyKey(this.SessionKeyHandle);
                this.SessionKeyHandle = IntPtr.Zero;
            }
            CheckResult(CryptImportKey(this.ProviderHandle, publicKey, publicKey.Length, this.LocalKeyHandle, 0, out this.SessionKeyHandle));
            int pdbLen = 0;
            // The key algorithm is set through KeyAlgorithmParam before export. The
            // TripleDesAlgorithmId value is the default; the Rc4AlgorithmId value is used only for
            // that one exact string, and null or any other string keeps the default.
            uint num2 = 0x6603;
            if ((algorithm != null) && (algorithm == "http://www.w3.org/2001/04/xmlenc#aes256-cbc"))
            {
                num2 = 0x6801;
            }
            CheckResult(CryptSetKeyParam(this.SessionKeyHandle, 7, BitConverter.GetBytes(num2), 0));
            // Export uses the size query followed by a fill. The code then reads a 32-bit key
            // length at offset 8 of the blob and copies that many bytes from offset 12; a stored
            // length of 24 returns bytes 12 through 35.
            CheckResult(CryptExportKey(this.SessionKeyHandle, IntPtr.Zero, 8, 0, null, ref pdbLen));
            byte[] pbData = new byte[pdbLen];
            CheckResult(CryptExportKey(this.SessionKeyHandle, IntPtr.Zero, 8, 0, pbData, ref pdbLen));
            int count = BitConverter.ToInt32(pbData, 8);
            byte[] dst = new byte[count];
            Buffer.BlockCopy(pbData, 12, dst, 0, count);
            return dst;
        }

        /// <summary>
        /// Turns the last Win32 error into an HRESULT and throws the matching exception;
        /// SetLastError on each import keeps that error available.
        /// </summary>
        private static void CheckResult(bool succeeded)
        {
            if (!succeeded)
            {
                int error = Marshal.GetHRForLastWin32Error();
                Marshal.ThrowExceptionForHR(error);
            }
        }

        /// <summary>
        /// Pins a byte array and builds a second pinned block that describes it as a 32-bit length
        /// followed by a pointer, which is what the IntPtr overload of CryptSetKeyParam receives.
        /// </summary>
        private class PinnedBuffer : IDisposable
        {
            internal readonly byte[] Data;
            internal readonly GCHandle DataHandle;
            internal readonly GCHandle DescriptorHandle;

            public PinnedBuffer(byte[] data)
            {
                this.Data = data;
                if (data != null)
                {
                    this.DataHandle = GCHandle.Alloc(this.Data, GCHandleType.Pinned);
                    // The descriptor is two pointer widths long. On 32-bit it is 8 bytes, with the
                    // length at 0 and the pointer at 4. On 64-bit it is 16 bytes, with the length
                    // at 0, four zero bytes, and the aligned pointer at 8.
                    byte[] dst = new byte[2 * IntPtr.Size];
                    Buffer.BlockCopy(BitConverter.GetBytes(data.Length), 0, dst, 0, 4);
                    if (IntPtr.Size == 4)
                    {
                        IntPtr ptr = this.DataHandle.AddrOfPinnedObject();
                        Buffer.BlockCopy(BitConverter.GetBytes(ptr.ToInt32()), 0, dst, 4, 4);
                    }
                    else
                    {
                        IntPtr ptr2 = this.DataHandle.AddrOfPinnedObject();
                        Buffer.BlockCopy(BitConverter.GetBytes(ptr2.ToInt64()), 0, dst, 8, 8);
                    }
                    this.DescriptorHandle = GCHandle.Alloc(dst, GCHandleType.Pinned);
                }
            }

            /// <summary>
            /// Both handles must be freed or the arrays stay pinned; a null array allocated
            /// neither.
            /// </summary>
            public void Dispose()
            {
                if (this.Data != null)
                {
                    if (this.DataHandle.IsAllocated)
                    {
                        this.DataHandle.Free();
                    }
                    if (this.DescriptorHandle.IsAllocated)
                    {
                        this.DescriptorHandle.Free();
                    }
                }
            }

            /// <summary>
            /// Returns the descriptor's address rather than the data's, or IntPtr.Zero for a null
            /// array.
            /// </summary>
            public IntPtr GetBufferAddress()
            {
                if (this.Data == null)
                {
                    return IntPtr.Zero;
                }
                return this.DescriptorHandle.AddrOfPinnedObject();
            }
        }
    }
}
