// Stands in for LEADTOOLS .NET (the assemblies Leadtools, Leadtools.Codecs and
// Leadtools.ImageProcessing), which is not to be had here. Only the types and members that 036's
// sipLeadTools calls, handing the work on to System.Drawing: images are read by GDI+ (one Bitmap a
// page), rotated with RotateFlip or a Graphics transform, and written as TIFF. RasterSupport.Unlock
// is kept in the caller and checks no key. Under Mono, libgdiplus writes TIFF uncompressed at 32
// bits a pixel, whatever bit depth is asked for.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;

namespace Leadtools
{
    public enum RasterSupportType
    {
        Document = 0
    }

    /// <summary>The file formats by LEADTOOLS' numbers; the caller names them by number.</summary>
    public enum RasterImageFormat
    {
        Unknown = 0,
        Gif = 2,
        Tif = 3,
        Bmp = 6,
        Jpeg = 10,
        CcittGroup4 = 29,
        Png = 75,
        TifxFaxG4 = 273
    }

    public static class RasterSupport
    {
        /// <summary>Checks no key: the formats handed on to System.Drawing need none.</summary>
        public static void Unlock(RasterSupportType type, string key)
        {
        }
    }

    public struct RasterColor
    {
        public RasterColor(int r, int g, int b)
        {
            R = r;
            G = g;
            B = b;
        }

        public int R;
        public int G;
        public int B;
    }

    /// <summary>An image of one or more pages, one Bitmap a page.</summary>
    public class RasterImage : IDisposable
    {
        internal List<Bitmap> Pages = new List<Bitmap>();
        internal int Current;

        public int PageCount { get { return Pages.Count; } }
        public int Width { get { return Pages[Current].Width; } }
        public int Height { get { return Pages[Current].Height; } }

        public void Dispose()
        {
            foreach (Bitmap b in Pages) b.Dispose();
            Pages.Clear();
        }
    }
}

namespace Leadtools.Codecs
{
    public enum CodecsSavePageMode
    {
        Append = 0,
        Insert = 1,
        Overwrite = 2,
        Replace = 3
    }

    public class CodecsImageInfo : IDisposable
    {
        public RasterImageFormat Format { get; internal set; }
        public int Width { get; internal set; }
        public int Height { get; internal set; }
        /// <summary>True where the file's orientation tag (274) asks for a turn.</summary>
        public bool IsRotated { get; internal set; }

        public void Dispose()
        {
        }
    }

    public class RasterCodecs
    {
        private const int TagCompression = 259;
        private const int TagOrientation = 274;

        public static void Startup()
        {
        }

        public CodecsImageInfo GetInformation(Stream stream, bool totalPages)
        {
            CodecsImageInfo info = new CodecsImageInfo();
            using (Image img = Image.FromStream(stream))
            {
                info.Width = img.Width;
                info.Height = img.Height;
                info.Format = FormatOf(img);
                short orientation = ShortTag(img, TagOrientation);
                info.IsRotated = orientation > 1;
            }
            return info;
        }

        public RasterImage Load(Stream stream)
        {
            RasterImage ri = new RasterImage();
            using (Image img = Image.FromStream(stream))
            {
                int count = 1;
                try { count = img.GetFrameCount(FrameDimension.Page); } catch (Exception) { }
                for (int i = 0; i < count; i++)
                {
                    if (count > 1) img.SelectActiveFrame(FrameDimension.Page, i);
                    ri.Pages.Add(new Bitmap(img));
                }
            }
            return ri;
        }

        /// <summary>Writes the pages firstPage to lastPage (1-based) as one TIFF or single image.</summary>
        public void Save(RasterImage image, Stream stream, RasterImageFormat format, int bitsPerPixel,
                         int firstPage, int lastPage, int firstSavePageNumber, CodecsSavePageMode pageMode)
        {
            // bitsPerPixel, firstSavePageNumber and pageMode are not read here, so the pages
            // always go to the stream as a new image from its current position. LEADTOOLS converts
            // to the bit depth asked for, and with Append, Insert or Replace it adds to or
            // replaces pages of an existing file.
            ImageFormat target = TargetFormat(format);
            if (target.Guid != ImageFormat.Tiff.Guid || firstPage == lastPage)
            {
                image.Pages[firstPage - 1].Save(stream, target);
                return;
            }
            ImageCodecInfo tiff = null;
            foreach (ImageCodecInfo c in ImageCodecInfo.GetImageEncoders())
                if (c.FormatID == ImageFormat.Tiff.Guid) tiff = c;
            Bitmap first = image.Pages[firstPage - 1];
            EncoderParameters ep = new EncoderParameters(1);
            ep.Param[0] = new EncoderParameter(Encoder.SaveFlag, (long)EncoderValue.MultiFrame);
            first.Save(stream, tiff, ep);
            for (int i = firstPage; i < lastPage; i++)
            {
                ep.Param[0] = new EncoderParameter(Encoder.SaveFlag, (long)EncoderValue.FrameDimensionPage);
                first.SaveAdd(image.Pages[i], ep);
            }
            ep.Param[0] = new EncoderParameter(Encoder.SaveFlag, (long)EncoderValue.Flush);
            first.SaveAdd(ep);
        }

        private static ImageFormat TargetFormat(RasterImageFormat format)
        {
            switch (format)
            {
                case RasterImageFormat.Gif: return ImageFormat.Gif;
                case RasterImageFormat.Bmp: return ImageFormat.Bmp;
                case RasterImageFormat.Jpeg: return ImageFormat.Jpeg;
                case RasterImageFormat.Png: return ImageFormat.Png;
                // CcittGroup4 and TifxFaxG4 fall to this default and are written as a TIFF in
                // GDI+'s own compression, not in the CCITT Group 4 compression that LEADTOOLS
                // gives them.
                default: return ImageFormat.Tiff;
            }
        }

        private static RasterImageFormat FormatOf(Image img)
        {
            Guid g = img.RawFormat.Guid;
            if (g == ImageFormat.Tiff.Guid)
                return ShortTag(img, TagCompression) == 4 ? RasterImageFormat.CcittGroup4 : RasterImageFormat.Tif;
            if (g == ImageFormat.Png.Guid) return RasterImageFormat.Png;
            if (g == ImageFormat.Jpeg.Guid) return RasterImageFormat.Jpeg;
            if (g == ImageFormat.Gif.Guid) return RasterImageFormat.Gif;
            if (g == ImageFormat.Bmp.Guid) return RasterImageFormat.Bmp;
            return RasterImageFormat.Unknown;
        }

        private static short ShortTag(Image img, int id)
        {
            foreach (PropertyItem p in img.PropertyItems)
                if (p.Id == id && p.Value != null && p.Value.Length >= 2) return BitConverter.ToInt16(p.Value, 0);
            return 0;
        }
    }
}

namespace Leadtools.ImageProcessing
{
    [Flags]
    public enum RotateCommandFlags
    {
        None = 0,
        Resize = 1,
        Resample = 2
    }

    public class RotateCommand
    {
        private readonly int angle;
        private readonly RotateCommandFlags flags;
        private readonly RasterColor fill;

        /// <summary>angle in hundredths of a degree, clockwise.</summary>
        public RotateCommand(int angle, RotateCommandFlags flags, RasterColor fillColor)
        {
            this.angle = angle;
            this.flags = flags;
            fill = fillColor;
        }

        /// <summary>Turns every page of the image in place.</summary>
        public void Run(RasterImage image)
        {
            for (int i = 0; i < image.Pages.Count; i++)
            {
                Bitmap src = image.Pages[i];
                image.Pages[i] = Rotated(src);
                if (!ReferenceEquals(src, image.Pages[i])) src.Dispose();
            }
        }

        private Bitmap Rotated(Bitmap src)
        {
            int a = ((angle % 36000) + 36000) % 36000;
            if (a % 9000 == 0)
            {
                RotateFlipType[] turns = { RotateFlipType.RotateNoneFlipNone, RotateFlipType.Rotate90FlipNone,
                                           RotateFlipType.Rotate180FlipNone, RotateFlipType.Rotate270FlipNone };
                Bitmap copy = new Bitmap(src);
                copy.RotateFlip(turns[a / 9000]);
                return copy;
            }
            double rad = a / 100.0 * Math.PI / 180.0;
            int w = src.Width, h = src.Height;
            if ((flags & RotateCommandFlags.Resize) != 0)
            {
                double c = Math.Abs(Math.Cos(rad)), s = Math.Abs(Math.Sin(rad));
                w = (int)Math.Ceiling(src.Width * c + src.Height * s);
                h = (int)Math.Ceiling(src.Width * s + src.Height * c);
            }
            Bitmap dst = new Bitmap(w, h);
            using (Graphics g = Graphics.FromImage(dst))
            {
                g.Clear(Color.FromArgb(fill.R, fill.G, fill.B));
                g.InterpolationMode = (flags & RotateCommandFlags.Resample) != 0
                    ? InterpolationMode.HighQualityBicubic : InterpolationMode.NearestNeighbor;
                g.TranslateTransform(w / 2f, h / 2f);
                g.RotateTransform(a / 100f);
                g.DrawImage(src, -src.Width / 2f, -src.Height / 2f, src.Width, src.Height);
            }
            return dst;
        }
    }
}
