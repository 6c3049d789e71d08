using System;
using System.Collections.Generic;
using System.IO;

namespace TeldaNia
{
    /// <summary>
    /// A feature file: 64-bit feature commands, each stored little-endian in 8 bytes.
    /// </summary>
    public class FeatureFile
    {
        public class Feature
        {
            public List<ulong> Commands { get; set; }
        }

        public List<Feature> Features { get; private set; }

        /// <summary>
        /// Reads the file into one feature holding all its commands. Bytes after the last whole
        /// command are ignored.
        /// </summary>
        public FeatureFile(string fileName)
        {
            byte[] bytes = File.ReadAllBytes(fileName);
            Feature feature = new Feature { Commands = new List<ulong>() };
            for (int i = 0; i + 8 <= bytes.Length; i += 8)
                feature.Commands.Add(BitConverter.ToUInt64(bytes, i));
            Features = new List<Feature> { feature };
        }
    }
}
