// Stand-in for Revit (RevitAPI.dll): writes the blank images of Document.ExportImage.
using System.IO;

namespace Autodesk.Revit.DB
{
    /// <summary>
    /// A white 8-bit grey TIFF: little-endian header, one directory of twelve entries, the two
    /// resolution fractions, then the pixels as one uncompressed strip.
    /// </summary>
    static class TiffImage
    {
        internal static void WriteBlank(string path, int width, int height, int dpi)
        {
            using (var w = new BinaryWriter(File.Create(path)))
            {
                const int pixels = 8 + 2 + 12 * 12 + 4 + 16;
                w.Write((byte)'I'); w.Write((byte)'I'); w.Write((short)42); w.Write(8);
                w.Write((short)12);
                void Entry(short tag, short type, int value)
                {
                    w.Write(tag); w.Write(type); w.Write(1);
                    if (type == 3) { w.Write((short)value); w.Write((short)0); } else w.Write(value);
                }
                Entry(256, 4, width);               // ImageWidth
                Entry(257, 4, height);              // ImageLength
                Entry(258, 3, 8);                   // BitsPerSample
                Entry(259, 3, 1);                   // Compression: none
                Entry(262, 3, 1);                   // PhotometricInterpretation: black is zero
                Entry(273, 4, pixels);              // StripOffsets
                Entry(277, 3, 1);                   // SamplesPerPixel
                Entry(278, 4, height);              // RowsPerStrip
                Entry(279, 4, width * height);      // StripByteCounts
                Entry(282, 5, pixels - 16);         // XResolution, at this offset
                Entry(283, 5, pixels - 8);          // YResolution
                Entry(296, 3, 2);                   // ResolutionUnit: inch
                w.Write(0);
                w.Write(dpi); w.Write(1); w.Write(dpi); w.Write(1);
                var row = new byte[width];
                for (int i = 0; i < width; i++) row[i] = 255;
                for (int i = 0; i < height; i++) w.Write(row);
            }
        }
    }
}
