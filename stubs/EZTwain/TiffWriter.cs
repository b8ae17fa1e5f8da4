// Part of the EZTwain stand-in: writes a multi-page TIFF (RGB, deflate-compressed, one strip a
// page), which libgdiplus can read but not write (Image.SaveAdd is not implemented there).
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.IO.Compression;
using System.Runtime.InteropServices;

/// <summary>
/// Writes a little-endian TIFF in one pass. For each page it writes the zlib-compressed RGB strip,
/// three bits-per-sample values and the resolution fraction, pads to an even offset, and then
/// writes the page's IFD. That IFD's offset is patched into the previous next-IFD pointer, which
/// for the first page is the header's; the last page's pointer stays zero.
/// </summary>
internal static class TiffWriter
{
    public static void Write(string file, List<Bitmap> pages)
    {
        using (var w = new BinaryWriter(File.Create(file)))
        {
            w.Write((byte)'I'); w.Write((byte)'I'); w.Write((short)42);
            long nextIfdPos = w.BaseStream.Position;
            w.Write(0);
            foreach (var page in pages)
            {
                byte[] strip = Deflate(Rgb(page));
                long stripPos = w.BaseStream.Position;
                w.Write(strip);
                long bitsPos = w.BaseStream.Position;
                w.Write((short)8); w.Write((short)8); w.Write((short)8);
                long resPos = w.BaseStream.Position;
                int dpi = (int)(page.HorizontalResolution > 1 ? page.HorizontalResolution : 96);
                w.Write(dpi); w.Write(1);
                if (w.BaseStream.Position % 2 == 1) w.Write((byte)0);
                long ifdPos = w.BaseStream.Position;
                w.BaseStream.Position = nextIfdPos; w.Write((int)ifdPos); w.BaseStream.Position = ifdPos;
                var tags = new (short tag, short type, int count, int value)[]
                {
                    (256, 4, 1, page.Width), (257, 4, 1, page.Height), (258, 3, 3, (int)bitsPos),
                    (259, 3, 1, 8), (262, 3, 1, 2), (273, 4, 1, (int)stripPos), (277, 3, 1, 3),
                    (278, 4, 1, page.Height), (279, 4, 1, strip.Length), (282, 5, 1, (int)resPos),
                    (283, 5, 1, (int)resPos), (296, 3, 1, 2),
                };
                w.Write((short)tags.Length);
                foreach (var t in tags)
                {
                    w.Write(t.tag); w.Write(t.type); w.Write(t.count);
                    if (t.type == 3 && t.count == 1) { w.Write((short)t.value); w.Write((short)0); }
                    else w.Write(t.value);
                }
                nextIfdPos = w.BaseStream.Position;
                w.Write(0);
            }
        }
    }

    private static byte[] Rgb(Bitmap page)
    {
        var d = page.LockBits(new Rectangle(0, 0, page.Width, page.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
        var px = new byte[d.Stride * d.Height];
        Marshal.Copy(d.Scan0, px, 0, px.Length);
        page.UnlockBits(d);
        var rgb = new byte[page.Width * page.Height * 3];
        int o = 0;
        for (int y = 0; y < page.Height; y++)
            for (int x = 0; x < page.Width; x++)
            {
                int i = y * d.Stride + x * 4;
                rgb[o++] = px[i + 2]; rgb[o++] = px[i + 1]; rgb[o++] = px[i];
            }
        return rgb;
    }

    // zlib stream (header, deflate data, Adler-32), as TIFF compression 8 wants.
    private static byte[] Deflate(byte[] data)
    {
        var ms = new MemoryStream();
        ms.WriteByte(0x78); ms.WriteByte(0x9C);
        using (var z = new DeflateStream(ms, CompressionLevel.Optimal, true)) z.Write(data, 0, data.Length);
        uint a = 1, b = 0;
        foreach (byte v in data) { a = (a + v) % 65521; b = (b + a) % 65521; }
        uint adler = (b << 16) | a;
        ms.WriteByte((byte)(adler >> 24)); ms.WriteByte((byte)(adler >> 16)); ms.WriteByte((byte)(adler >> 8)); ms.WriteByte((byte)adler);
        return ms.ToArray();
    }
}
