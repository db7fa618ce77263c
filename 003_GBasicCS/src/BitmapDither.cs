using System;
using System.Drawing;

namespace GBasicCS
{
    /// <summary>
    /// Reduces a photo to grey levels for the printers that print black and white only.
    /// </summary>
    public static class BitmapDither
    {
        /// <summary>
        /// Dithers the bitmap in place with Floyd-Steinberg error diffusion: each pixel becomes
        /// the nearest of 2^bits grey levels (1 bit: black or white) and its error is spread on
        /// the neighbours not yet done (7/16 right, 3/16 below left, 5/16 below, 1/16 below right).
        /// </summary>
        public static void FloydSteinbergDither(Bitmap bmp, int bits)
        {
            int levels = (1 << bits) - 1;
            int width = bmp.Width, height = bmp.Height;
            float[,] grey = new float[width, height];
            for (int y = 0; y < height; y++)
            {
                for (int x = 0; x < width; x++)
                {
                    Color c = bmp.GetPixel(x, y);
                    grey[x, y] = 0.299f * c.R + 0.587f * c.G + 0.114f * c.B;
                }
            }
            for (int y = 0; y < height; y++)
            {
                for (int x = 0; x < width; x++)
                {
                    float old = grey[x, y];
                    int level = (int)Math.Round(Math.Max(0f, Math.Min(255f, old)) * levels / 255f);
                    int value = level * 255 / levels;
                    bmp.SetPixel(x, y, Color.FromArgb(value, value, value));
                    float error = old - value;
                    if (x + 1 < width) grey[x + 1, y] += error * 7 / 16;
                    if (y + 1 < height)
                    {
                        if (x > 0) grey[x - 1, y + 1] += error * 3 / 16;
                        grey[x, y + 1] += error * 5 / 16;
                        if (x + 1 < width) grey[x + 1, y + 1] += error * 1 / 16;
                    }
                }
            }
        }
    }
}
