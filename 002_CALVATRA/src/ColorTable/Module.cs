/*
 * Managed HLS to RGB conversion for ColorTable. Hue, luminance and saturation run from 0 to 240,
 * and the result is packed like a Windows COLORREF: red in the low byte, then green, then blue,
 * with the top byte zero. CWAX3DGraph swaps red and blue back when it reads the table.
 */
using System;

namespace ColorTable
{
    public static class Module
    {
        private const int HLSMAX = 240;
        private const int RGBMAX = 255;

        /// <summary>
        /// Integer conversion with rounding at each step. Examples: (0, 120, 240) is pure red,
        /// 0x0000FF; (160, 120, 240) is pure blue, 0xFF0000; zero saturation gives a grey of
        /// lum * 255 / 240 in all three channels, whatever the hue.
        /// </summary>
        public static uint ColorHLSToRGB(ushort hue, ushort lum, ushort sat)
        {
            int r, g, b;

            if (sat == 0)
            {
                r = g = b = (lum * RGBMAX) / HLSMAX;
            }
            else
            {
                int magic2;
                if (lum <= HLSMAX / 2)
                {
                    magic2 = (lum * (HLSMAX + sat) + (HLSMAX / 2)) / HLSMAX;
                }
                else
                {
                    magic2 = lum + sat - ((lum * sat) + (HLSMAX / 2)) / HLSMAX;
                }
                int magic1 = 2 * lum - magic2;
                r = (HueToRGB(magic1, magic2, hue + (HLSMAX / 3)) * RGBMAX + (HLSMAX / 2)) / HLSMAX;
                g = (HueToRGB(magic1, magic2, hue) * RGBMAX + (HLSMAX / 2)) / HLSMAX;
                b = (HueToRGB(magic1, magic2, hue - (HLSMAX / 3)) * RGBMAX + (HLSMAX / 2)) / HLSMAX;
            }
            return (uint)(((b & 255) << 16) | ((g & 255) << 8) | (r & 255));
        }

        /// <summary>
        /// One channel from the two intermediate levels and a hue shifted into 0..240: a rising
        /// ramp over the first sixth, the upper level to one half, a falling ramp to two thirds,
        /// and the lower level after that.
        /// </summary>
        private static int HueToRGB(int n1, int n2, int hue)
        {
            if (hue < 0)
            {
                hue = hue + HLSMAX;
            }
            if (hue > HLSMAX)
            {
                hue = hue - HLSMAX;
            }
            if (hue < (HLSMAX / 6))
            {
                return n1 + (((n2 - n1) * hue + (HLSMAX / 12)) / (HLSMAX / 6));
            }
            if (hue < (HLSMAX / 2))
            {
                return n2;
            }
            if (hue < ((HLSMAX * 2) / 3))
            {
                return n1 + (((n2 - n1) * (((HLSMAX * 2) / 3) - hue) + (HLSMAX / 12)) / (HLSMAX / 6));
            }
            return n1;
        }
    }
}
