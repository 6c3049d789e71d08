using System.Text;

namespace TeldaNia
{
    /// <summary>
    /// Enciphers a 64-bit block (two 32-bit words) with TEA, the Tiny Encryption Algorithm, under
    /// a 128-bit key of four words.
    /// </summary>
    public class Crypto
    {
        private const uint DELTA = 0x9E3779B9;

        /// <summary>
        /// The key words from a key string: its first 16 ASCII bytes, zero padded, taken
        /// little-endian four at a time.
        /// </summary>
        public uint[] FormatKey(string keyString)
        {
            byte[] bytes = new byte[16];
            byte[] text = Encoding.ASCII.GetBytes(keyString);
            System.Array.Copy(text, bytes, System.Math.Min(text.Length, 16));
            uint[] key = new uint[4];
            for (int i = 0; i < 4; i++)
                key[i] = System.BitConverter.ToUInt32(bytes, i * 4);
            return key;
        }

        /// <summary>
        /// Enciphers v[0] and v[1] in place, 32 cycles.
        /// </summary>
        public void code(uint[] v, uint[] k)
        {
            uint v0 = v[0], v1 = v[1], sum = 0;
            for (int i = 0; i < 32; i++)
            {
                sum += DELTA;
                v0 += ((v1 << 4) + k[0]) ^ (v1 + sum) ^ ((v1 >> 5) + k[1]);
                v1 += ((v0 << 4) + k[2]) ^ (v0 + sum) ^ ((v0 >> 5) + k[3]);
            }
            v[0] = v0;
            v[1] = v1;
        }
    }
}
