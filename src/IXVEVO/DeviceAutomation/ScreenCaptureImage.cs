using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// This class provides methods for creating <see cref="System.Drawing.Image"/> objects from a device screen capture.
    /// </summary>
    internal static class ScreenCaptureImage
    {
        /// <summary>
        /// Creates a new image from the specified stream header.
        /// </summary>
        /// <param name="stream">The stream to read the image from.</param>
        /// <returns>A new image from the specified stream.</returns>
        /// <remarks>
        /// This is necessary since the Metafile format apparently has an issue with the base <see cref="Image.FromStream(Stream)"/>
        /// method. It will throw an <see cref="OutOfMemoryException"/> if the source of the stream is not an actual image or the
        /// method can't determine the type of image contained in the stream.
        /// </remarks>
        public static Image FromStream(Stream stream)
        {
            using (var metafile = Image.FromStream(stream))
                return new Bitmap(metafile);
        }

        /// <summary>
        /// Creates an <see cref="Image"/> from the specific 8-bit array of JPEG screen capture data.
        /// </summary>
        /// <param name="screenData">The 8-bit array of data to create an image from.</param>
        /// <returns>An <see cref="Image"/> made from the specified data.</returns>
        public static Image FromBytes(byte[] screenData)
        {
            using (var stream = new MemoryStream())
            {
                stream.Write(screenData, 0, screenData.Length);
                stream.Position = 0;
                return FromStream(stream);
            }
        }

        /// <summary>
        /// Creates an <see cref="Image"/> from the specific 8-bit array of 24-bit RGB screen capture data.
        /// </summary>
        /// <param name="screenData">The 8-bit array of data to create an image from.</param>
        /// <param name="width">The width of the image.</param>
        /// <param name="height">The height of the image.</param>
        /// <returns>An <see cref="Image"/> made from the specified data.</returns>
        public static Image FromPhoenixBytes(byte[] screenData, int width, int height)
        {
            Bitmap bitmap = null;

            try
            {
                bitmap = new Bitmap(width, height, PixelFormat.Format24bppRgb);
                var bitmapData = bitmap.LockBits(new Rectangle(0, 0, bitmap.Width, bitmap.Height), ImageLockMode.WriteOnly, bitmap.PixelFormat);

                // Could do a straight copy if there's no padding between rows
                if (bitmapData.Stride == bitmap.Width * 3)
                {
                    Marshal.Copy(screenData, 0, bitmapData.Scan0, bitmap.Width * bitmap.Height * 3);
                }
                else
                {
                    // Copy line by line because there's padding
                    for (int row = 0; row < bitmap.Height; row++)
                    {
                        IntPtr rowStartPosition = new IntPtr(bitmapData.Scan0.ToInt64() + (long)bitmapData.Stride * row);
                        Marshal.Copy(screenData, row * bitmap.Width * 3, rowStartPosition, bitmap.Width * 3);
                    }
                }

                bitmap.UnlockBits(bitmapData);

                return bitmap;
            }
            catch
            {
                bitmap?.Dispose();
                throw;
            }
        }
    }
}
