/*
 * Builds a table of 32-bit ARGB colors with the alpha byte set to 255, computed from a hue ramp in
 * HLS and converted to RGB. The constructors only choose the index range passed to Create, which
 * fills the table once. Blend and the byte helpers split and repack channels to interpolate
 * between two entries.
 */
using System;

namespace ColorTable
{
    [Serializable()]
    public class ColorTable
    {
        /// <summary>
        /// Packed as alpha, blue, green, red from the top byte down, a COLORREF under the alpha
        /// byte; the Table property hands out this same array, not a copy.
        /// </summary>
        uint[] mTable;
        int mSize;

        public ColorTable(int min, int max)
        {
            Create(min, max);
        }

        public ColorTable(int min)
        {
            Create(min, 256);
        }

        public ColorTable()
        {
            Create(0, 256);
        }

        // Properties
        public uint[] Table
        {
            get
            {
                return mTable;
            }
        }

        public int Size
        {
            get
            {
                return mSize;
            }
           
        }

        /// <summary>
        /// max becomes the table length and only entries min..max-1 are filled, so entries below
        /// min stay zero; with min &gt;= max the loop never runs and the whole table is zero. H, L
        /// and S all stay within 0 to 240.
        /// </summary>
        private void Create(int min, int max)
        {
            mSize = max;
            mTable = new uint[mSize];

            int i = min;
            if (min < mSize) {
                // mSize + k equals mSize - 1 - min, the last value of j, so the hue fraction runs
                // from 0 to exactly 1.
                int k = -1 - min;
                int j = 0;
                do {
                    int S = 180;
                    int L = 120;

                    // scale luminance at top of table
                    if (j < (mSize - min) / 40) {
                        // The first (mSize - min) / 40 entries ramp L up from 0 along a square
                        // root; for 256 entries from 0, j = 3 gives sqrt(120 / 256) * 120, about
                        // 82.
                        double search = ((double)j * 40.0) / ((double)(mSize - min));
                        search = Math.Pow(search, 0.5); // x^(1/2)
                        L = (ushort)((uint)System.Math.Round((double)(search * 120.0)) & 65535u);
                    }

                    // scale saturation on right end of table
                    if (i > mSize - mSize / 8) {
                        // In the top eighth S fades below 180 and L rises toward 240; for 256
                        // entries, i = 240 gives S = 16 * 1440 / 256 = 90 and L = 120 + 16 * 120 *
                        // 8 / 256 = 180.
                        S = (ushort)(((ulong)(mSize - i) * 1440uL) / (ulong)mSize);
                        L = (ushort)(((int)((ulong)((long)(mSize / 8 + i - mSize) * (long)(240 - L)) << 3) / mSize) + L);
                    }

                    // resulting color hue
		            double hue = (double)j / (double)(mSize + k);
                    hue = Math.Pow(hue, 0.5);
                    // Negative hues wrap by adding 240, so j = 0 gives -80 + 240 = 160 and the
                    // last entry gives 260 - 80 = 180.
                    int H = (int)System.Math.Round((double)(hue * 260.0)) - 80;
                    if(H < 0)
                    {
                        H = H + 240;
                    }
            		mTable[i] = Module.ColorHLSToRGB((ushort) H, (ushort) L, (ushort) S) | 4278190080u;
                    i = i + 1;
                    j = j + 1;
                } while (i < mSize);

    		}
        }

        /// <summary>
        /// Interpolates each channel linearly between the two entries, given in either order, and
        /// overwrites only the entries strictly between them. With 10 and 14, entries 11 to 13 get
        /// 0.25, 0.5 and 0.75 of the way from entry 10 to entry 14, each channel truncated and
        /// masked to a byte.
        /// </summary>
        private void Blend(int index1, int index2)
        {
    			int i, j;
                if (index1 < index2) {
                    i = index1;
                    j = index2;
                } else {
                    i = index2;
                    j = index1;
                }

                int k, n;
        		k = j - i;

            	int c;
            	double d;
		        int i1 = A(mTable[i]);
                n = R(mTable[i]);
                int g1 = G(mTable[i]);
                int h1 = B(mTable[i]);
		        int j1 = A(mTable[j]) - i1;
    		    int k1 = R(mTable[j]) - n;
                int l1 = G(mTable[j]) - g1;
    		    int m1 = B(mTable[j]) - h1;

                c = 1;
                if( 1 < k ){
    			    double b1 = m1, c1 = h1;
    			    double a1 = l1, d1 = g1;
    			    double s = k1;
                    double n1 = n;
                    double f2 = k;
                    double g2 = j1, e3 = i1;
                    do{
                        d = (double)c/f2;
                        mTable[c+i] = Color(
                            (byte)((uint)(g2*d+e3) & 255u), 
                            (byte)((uint)(s*d+n1) & 255u), 
                            (byte)((uint)(a1*d+d1) & 255u), 
                            (byte)((uint)(b1*d+c1) & 255u));
                        c++;
                    }
                    while(c<k);

                }
        }

        private byte A(uint color)
        {
            return (byte) (color >> 24);
        }

        private byte R(uint color)
        {
            return (byte) (color >> 16);
        }

        private byte G(uint color)
        {
            return (byte) (color >> 8);
        }

        private byte B(uint color)
        {
            return (byte) (color);
        }

        private uint Color(byte a, byte r, byte g, byte b)
        {
            return (((uint) a*256+r)*256+g)*256+b;
        }
    }
}
