/*
 * Computes a SHA-1 hash over the four parts of an update packet and checks a Base64 DSA signature
 * against it with the public key held in the static Key_ fields. CalcChecksum rewinds each given
 * stream and copies its bytes into one memory buffer in the fixed order FWUpdater1, FWUpdater2,
 * Firmware, Readme. A null part writes a fixed five-byte filler instead. It hashes the buffer and
 * rewinds the streams again. VerifySignedChecksum calls CalcChecksum, loads the Key_ fields into a
 * DSA provider at each call and returns true only when the signature matches.
 */
using System;
using System.IO;
using System.Security.Cryptography;

namespace Jalvanor.NBM_TS
{
    public static class CUpdatePacketChecksum 
    {
        // DSA public key used to verify the signed checksum (placeholder values, the real key parameters must be set)
        public static byte[] Key_P = new byte[128];

        /// <summary>
        /// Q is 20 bytes (160 bits) and P, G and Y are 128 bytes (1024 bits), the sizes of the
        /// 1024-bit DSA key the verifier creates.
        /// </summary>
        public static byte[] Key_Q = new byte[20];
                
        public static byte[] Key_G = new byte[128];
                
        public static byte[] Key_Y = new byte[128];


        /// <summary>
        /// Given streams must support Seek. The order of the parts and the fillers are part of the
        /// hashed input, so changing either changes every checksum and no longer matches signatures
        /// made before.
        /// </summary>
        public static byte[] CalcChecksum(string PacketName, Stream FWUpdater1, Stream FWUpdater2, Stream Firmware, Stream Readme)
        {
            byte[] hashBytes;

            // 2097152 bytes (2 MiB) is only the initial capacity; the stream grows when the parts
            // are larger.
            MemoryStream memStream = new MemoryStream(2097152);
            BinaryWriter bw = new BinaryWriter(memStream, System.Text.Encoding.Unicode);

            // Rewinding first makes a stream that was already read still hash from its first byte.
            if (FWUpdater1 != null)
                FWUpdater1.Seek(0, SeekOrigin.Begin);

            if (FWUpdater2 != null)
                FWUpdater2.Seek(0, SeekOrigin.Begin);

            if (Firmware != null)
                Firmware.Seek(0, SeekOrigin.Begin);

            if (Readme != null)
                Readme.Seek(0, SeekOrigin.Begin);


            int val;


            //-------------------- write FWUpdater1

            if (FWUpdater1 != null)
            {
                // ReadByte returns -1 at the end, so the loop copies every byte; an empty stream
                // adds nothing, unlike a null one.
                val = FWUpdater1.ReadByte();
                while (val >= 0)
                {
                    memStream.WriteByte((byte)val);
                    val = FWUpdater1.ReadByte();
                }
            }
            else
            {
                // Filler for a missing part, so a null part still adds bytes to the input.
                memStream.Write(new byte[5] { 5, 6, 1, 2, 2 }, 0, 5);
            }


            //-------------------- write FWUpdater2

            if (FWUpdater2 != null)
            {
                val = FWUpdater2.ReadByte();
                while (val >= 0)
                {
                    memStream.WriteByte((byte)val);
                    val = FWUpdater2.ReadByte();
                }
            }
            else
            {
                memStream.Write(new byte[5] { 3, 3, 1, 2, 2}, 0, 5);
            }

            //-------------------- write Firmware

            if (Firmware != null)
            {
                val = Firmware.ReadByte();
                while (val >= 0)
                {
                    memStream.WriteByte((byte)val);
                    val = Firmware.ReadByte();
                }
            }
            else
            {
                memStream.Write(new byte[5] { 0, 0, 8, 8, 0 }, 0, 5);
            }


            //-------------------- write Readme

            if (Readme != null)
            {
                val = Readme.ReadByte();
                while (val >= 0)
                {
                    memStream.WriteByte((byte)val);
                    val = Readme.ReadByte();
                }
            }
            else
            {
                memStream.Write(new byte[5] { 9, 9, 2, 9, 9 }, 0, 5);

            }


            //------------------------------------------------------


            if (FWUpdater1 != null)
                FWUpdater1.Seek(0, SeekOrigin.Begin);

            // Leaves the given streams at their start for whoever reads them next.
            if (FWUpdater2 != null)
                FWUpdater2.Seek(0, SeekOrigin.Begin);

            if (Firmware != null)
                Firmware.Seek(0, SeekOrigin.Begin);

            if (Readme != null)
                Readme.Seek(0, SeekOrigin.Begin);

            SHA1Managed shaHash = new SHA1Managed();
            // After writing, the position is at the end; without this seek ComputeHash would read
            // zero bytes.
            memStream.Seek(0, System.IO.SeekOrigin.Begin);
            // SHA-1 yields 20 bytes, the size of Q.
            hashBytes = shaHash.ComputeHash(memStream);
            shaHash.Clear();
            return hashBytes;
        }


        /// <summary>
        /// SignedChecksum is Base64 text; the provider expects a 40-byte signature (r and s, 20
        /// bytes each).
        /// </summary>
        public static bool VerifySignedChecksum(string PacketName, Stream FWUpdater1, Stream FWUpdater2, 
                                                Stream Firmware, Stream Readme, string SignedChecksum)
        {
            byte[] hash = CalcChecksum(PacketName, FWUpdater1, FWUpdater2, Firmware, Readme);

            // Create a DSACryptoServiceProvider and load the public key into it
            DSACryptoServiceProvider dsaCrypto = new DSACryptoServiceProvider(1024);
            // Only the public values are set, so the provider can verify but not sign.
            DSAParameters dsaKeyParams = new DSAParameters();

            dsaKeyParams.P = Key_P;
            dsaKeyParams.Q = Key_Q;
            dsaKeyParams.G = Key_G;
            dsaKeyParams.Y = Key_Y;

            // Stays false when any step below throws.
            bool b = false;
            try // a key or signature that can't be used verifies nothing
            {
                dsaCrypto.ImportParameters(dsaKeyParams);
                // VerifyHash needs the OID to know which algorithm produced the hash.
                string oid = CryptoConfig.MapNameToOID("SHA1");
                // Text that isn't valid Base64 throws FormatException, which is caught, so the
                // result is false.
                b = dsaCrypto.VerifyHash(hash, oid, Convert.FromBase64String(SignedChecksum));
            }
            catch (Exception) { }
            // Releases the key whether or not verification succeeded.
            dsaCrypto.Clear();
            return b;
        }
    }
}
