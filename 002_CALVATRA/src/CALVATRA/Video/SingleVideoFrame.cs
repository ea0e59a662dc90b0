/*
 * Holds one camera frame whose raw pixels sit in unmanaged memory as 16-bit or 8-bit values, and
 * turns them into a cached grid of signed shorts on demand. The Pixel getter lets
 * SubtractTheBackground build that grid minus a matching background, or else scales the raw values
 * itself. GetObjectData copies the buffers into managed arrays. The serialization constructor
 * checks those arrays against the frame size and copies them into fresh unmanaged memory, which
 * DeleteUnmanagedHeap frees.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Runtime.Serialization;

using CALVATRA.Video;

#pragma warning disable 414, 219
namespace CALVATRA.Video
{
	[Serializable]
	public class SingleVideoFrame:VideoFrame
	{
		////////////////////////  member variables /////////////////////////////////////

		public unsafe ushort* mRawPixel16;
		/// <summary>
		/// Base of the 8-bit raw buffer. Both pointers may be set, and Pixel then uses only the
		/// 16-bit one.
		/// </summary>
		public unsafe byte* mRawPixel8;

		////////////////////////////////  constructors  ////////////////////////////////////

		protected unsafe SingleVideoFrame(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			int intArraySize, i;

			// deserialize the raw pixel array
			int NumberOfGreyLevels = info.GetInt32("Reserved24");
			// Reserved entries hold the zeros and nulls that GetObjectData writes; they are read
			// and discarded.
			NumberOfGreyLevels = info.GetInt32("Reserved25");
			object obj1 = info.GetValue("Reserved26", typeof(System.Object));
			object obj2 = info.GetValue("Reserved27", typeof(System.Object));
			// BytesPerRawPixel is a bit mask: 2 marks a stored 16-bit array and 1 marks an 8-bit
			// one.
			int BytesPerRawPixel = info.GetInt32("BytesPerRawPixel");
			int NumberOfBits = info.GetInt32("NumberOfGreyLevels");
			NumberOfBits = info.GetInt32("NumberOfBits");
			if((BytesPerRawPixel & 0x2) != 0)
			{
				// 16 bit pixel data - copy to unmanaged heap
				ushort[] myRawPixel16 = (ushort[])info.GetValue("RawPixel16", typeof(ushort[]));
				// Rejects the array before allocating if it cannot cover every row the Pixel
				// getter will read.
				CheckRawPixelLength(myRawPixel16.Length, 2);
				// Shifting left by one doubles the element count into the byte count AllocHGlobal
				// needs.
				intArraySize = myRawPixel16.Length << 1;
				mRawPixel16 = (ushort *)global::System.Runtime.InteropServices.Marshal.AllocHGlobal(intArraySize);
				for(i = 0; i < myRawPixel16.Length; i++)
				{
					*(mRawPixel16 + i) = (ushort)myRawPixel16[i];
				}
			}
			if((BytesPerRawPixel & 0x1) != 0)
			{
				// 8 bit pixel data - copy to unmanaged heap
				byte[] myRawPixel8 = (byte[])info.GetValue("RawPixel8", typeof(byte[]));
				CheckRawPixelLength(myRawPixel8.Length, 1);
				intArraySize = myRawPixel8.Length;
				mRawPixel8 = (byte *)global::System.Runtime.InteropServices.Marshal.AllocHGlobal(intArraySize);
				for(i = 0; i < myRawPixel8.Length; i++)
				{
					*(mRawPixel8 + i) = myRawPixel8[i];
				}
			}
			int csr = info.GetInt32("Reserved28");
			csr = info.GetInt32("Reserved29");
			object aaa = info.GetValue("Reserved30", typeof(System.Object));
			object bbb = info.GetValue("Reserved31", typeof(System.Object));
		}

		/// <summary>
		/// Throws SerializationException for negative sizes or for a byte total past int.MaxValue.
		/// It then requires enough elements for the last pixel read: the stride in elements times
		/// (height - 1), plus the width. A 640 by 480 16-bit frame with 1280-byte rows needs 1280 *
		/// 479 / 2 + 640 = 307200. Frames with zero width or height skip the length check.
		/// </summary>
		private void CheckRawPixelLength(long length, int bytesPerElement)
		{
			if(mWidth < 0 || mHeight < 0 || mRawBytesPerRow < 0 || (long)mRawBytesPerRow * mHeight > int.MaxValue)
			{
				throw new SerializationException("Frame dimensions are invalid");
			}
			if(mWidth > 0 && mHeight > 0)
			{
				long required = (long)mRawBytesPerRow * (mHeight - 1) / bytesPerElement + mWidth;
				if(required > length)
				{
					throw new SerializationException("Raw pixel data is shorter than the frame dimensions");
				}
			}
		}

		public SingleVideoFrame()
		{
			mDataCache = new SortedList();
			mSDataCache = SortedList.Synchronized(mDataCache);
			mPixelValid = false;
		}

		/// <summary>
		/// Frees whichever buffers are set and nulls the pointers, so a second call does nothing
		/// and a later uncached Pixel read throws.
		/// </summary>
		public unsafe void DeleteUnmanagedHeap()
		{
			if(mRawPixel8 != null)
			{
				global::System.Runtime.InteropServices.Marshal.FreeHGlobal((IntPtr)this.mRawPixel8);
				mRawPixel8 = null;
			}

			if(mRawPixel16 != null)
			{
				global::System.Runtime.InteropServices.Marshal.FreeHGlobal((IntPtr)this.mRawPixel16);
				mRawPixel16 = null;
			}
		}

		/// <summary>
		/// MemberwiseClone copies the raw pointers, so the copy shares the unmanaged buffers, the
		/// pixel grid and the caches with the original; freeing through one leaves the other
		/// pointing at released memory.
		/// </summary>
		public SingleVideoFrame ShallowCopy()
		{
			return (SingleVideoFrame)this.MemberwiseClone();	// ShallowCopy
		}

		/////////////////////////////    properties    ///////////////////////////////////

		public override unsafe short[,] Pixel
		{
			// Returns the cached grid while mPixelValid is set; otherwise background subtraction
			// gets the first chance to fill it. Without a usable background the raw data is scaled
			// here. 16-bit values are shifted right once (40000 becomes 20000) and 8-bit values
			// are multiplied by 128 (200 becomes 25600). This puts both on one 0 to 32767 scale,
			// with mZeroLevel scaled the same way.
			get
			{
				// return short[,] representation of pixel data
				if(mPixelValid)
				{
					return mPixel;
				}
				else
				{
					mPixelValid = false;
					if(mSubtractBackground)
					{
						SubtractTheBackground();
					}
					if(mPixelValid)
					{
						return mPixel;
					}
					int i, j, k, row, index;

					// The grid is reused across reads and reallocated only when the frame size
					// changes.
					if(mPixel == null || mPixel.GetLength(0) != mHeight || mPixel.GetLength(1) != mWidth)
					{
						mPixel = new short[mHeight, mWidth];
						mPixel.Initialize();
					}
					if(mRawPixel16 != null)
					{	// 16 bit wide data
						for(i = 0; i < mPixel.GetLength(0); i++)
						{
							// The stride is in bytes, so halving it gives the element offset of
							// row i; rows may extend past the width.
							row = mRawBytesPerRow * i / 2;
							for(j = 0; j < mPixel.GetLength(1); j++)
							{
								index = row + j;
								mPixel[i, j] = (short)((*(mRawPixel16 + index)) >> 1);
							}
						}
						mZeroLevel = mRawZeroLevel * 0.5;
					}
					else
					{
						if(mRawPixel8 != null)
						{	// 8 bit wide data
							for(i = 0; i < mPixel.GetLength(0); i++)
							{
								k = mRawBytesPerRow * i;
								for(j = 0; j < mPixel.GetLength(1); j++)
								{
									mPixel[i,j] = (short)(*(mRawPixel8 + j + k) * 128);
								}
							}
							mZeroLevel = mRawZeroLevel * 128.0;
						}
						else
						{
							ApplicationException E = new ApplicationException("No non-zero pixel pointer");
							E.Source = "Class SingleVideoFrame, Function get_Pixel";
							throw E;
						}
					}
					mPixelValid = true;
					return mPixel;
				}
			}
		}

		/// <summary>
		/// The setter replaces the pointer without freeing the one held before or clearing the
		/// cached grid.
		/// </summary>
		public unsafe ushort * RawPixel16
		{
			get
			{
				return mRawPixel16;
			}
			set
			{
				this.mRawPixel16 = value;
			}
		}

		public unsafe byte * RawPixel8
		{
			get
			{
				return mRawPixel8;
			}
			set
			{
				this.mRawPixel8 = value;
			}
		}

		////////////////////////////////  functions  //////////////////////////////////

		/// <summary>
		/// Largest raw value in the frame, before any scaling or background subtraction. The
		/// 16-bit buffer is used when set, as in Pixel, and only the first Width values of each row
		/// are read, so row padding never counts. Throws when neither buffer is set.
		/// </summary>
		public unsafe int GetRawPixelMaxValue()
		{
			int i, j, max = 0;

			if(mRawPixel16 != null)
			{	// 16 bit wide data
				for(i = 0; i < mHeight; i++)
				{
					ushort* row = mRawPixel16 + mRawBytesPerRow * i / 2;
					for(j = 0; j < mWidth; j++)
					{
						if(row[j] > max)
						{
							max = row[j];
						}
					}
				}
			}
			else
			{
				if(mRawPixel8 != null)
				{	// 8 bit wide data
					for(i = 0; i < mHeight; i++)
					{
						byte* row = mRawPixel8 + mRawBytesPerRow * i;
						for(j = 0; j < mWidth; j++)
						{
							if(row[j] > max)
							{
								max = row[j];
							}
						}
					}
				}
				else
				{
					ApplicationException E = new ApplicationException("No non-zero pixel pointer");
					E.Source = "Class SingleVideoFrame, Function GetRawPixelMaxValue";
					throw E;
				}
			}
			return max;
		}

		public override unsafe void GetObjectData (SerializationInfo info, StreamingContext context)
		{
			// These keys mirror those the serialization constructor reads; the reserved and count
			// entries are always zero or null.
			base.GetObjectData(info, context);

			info.AddValue("Reserved24", 0);
			info.AddValue("Reserved25", 0);
			info.AddValue("Reserved26", null, typeof(System.Object));
			info.AddValue("Reserved27", null, typeof(System.Object));

			int NumberOfBits = 0;

			// Builds the BytesPerRawPixel mask: 2 for a 16-bit buffer, plus 1 for an 8-bit one.
			if(mRawPixel16 != null)
			{
				NumberOfBits = 2;
			}
			if(mRawPixel8 != null)
			{
				NumberOfBits = NumberOfBits + 1;
			}
			info.AddValue("BytesPerRawPixel", NumberOfBits);
			info.AddValue("NumberOfGreyLevels", 0);
			info.AddValue("NumberOfBits", 0);

			int intArraySize, i, j, k;

			if((NumberOfBits & 0x2) != 0)
			{
				// 16 bit wide data - store one-dimensional array
				ushort[] myRawPixel16;

				// The whole stride is stored, padding included, so a frame with 1280-byte rows and
				// 480 rows gives 307200 elements.
				intArraySize = (mRawBytesPerRow * mHeight / 2);
				myRawPixel16 = new ushort[intArraySize];
				myRawPixel16.Initialize();

				for(i = 0; i < intArraySize; i++)
				{
					myRawPixel16[i] = *(mRawPixel16 + i);
				}
				info.AddValue("RawPixel16", myRawPixel16);
			}
			if((NumberOfBits & 0x1) != 0)
			{
				// 8 bit wide data - store one-dimensional array
				byte[] myRawPixel8;

				intArraySize = mRawBytesPerRow * mHeight;
				myRawPixel8 = new byte[intArraySize];
				myRawPixel8.Initialize();

				for(i = 0; i < intArraySize; i++)
				{
					myRawPixel8[i] = *(mRawPixel8 + i);
				}
				info.AddValue("RawPixel8", myRawPixel8);
			}

			info.AddValue("Reserved28", 0);
			info.AddValue("Reserved29", 0);
			info.AddValue("Reserved30", null, typeof(System.Object));
			info.AddValue("Reserved31", null, typeof(System.Object));
		}

		///////////////////////   protected functions   //////////////////////////////////////
		protected override unsafe void SubtractTheBackground()
		{
			// Works only with a background of equal width and height; otherwise nothing changes
			// and the Pixel getter converts without subtraction.
			if(mBackgroundFrame != null && mWidth == mBackgroundFrame.Width && mHeight == mBackgroundFrame.Height)
			{
				int i, j, row, difference;

				// Pixels already converted are adjusted in place; otherwise the differences are
				// taken straight from the raw data with the Pixel getter's scaling.
				if(PixelValid)
				{
					for(i = 0; i < mPixel.GetLength(0); i++)
					{
						for(j = 0; j < mPixel.GetLength(1); j++)
						{
							difference = mPixel[i, j] - mBackgroundFrame.Pixel[i, j];
							// Clamps to the short range, so 32767 minus -32768 would give 65535
							// and is stored as 32767.
							if(difference < -0x8000)
							{
								difference = -0x8000;
							}
							else
							{
								if(difference > 0x7fff)
								{
									difference = 0x7fff;
								}
							}
							mPixel[i, j] = (short)difference;
						}
					}
				}
				else
				{
					if(mPixel == null || mPixel.GetLength(0) != Height || mPixel.GetLength(1) != Width)
					{
						mPixel = new short[Height, Width];
						mPixel.Initialize();
					}
					if(RawPixel16 != null)
					{	// 16 bit wide data
						for(i = 0; i < mPixel.GetLength(0); i++)
						{
							row = RawBytesPerRow * i / 2;
							for(j = 0; j < mPixel.GetLength(1); j++)
							{
								int index = row + j;
								difference = ((*(mRawPixel16 + index)) >> 1) - mBackgroundFrame.Pixel[i, j];
								if(difference < -0x8000)
								{
									difference = -0x8000;
								}
								else
								{
									if(difference > 0x7fff)
									{
										difference = 0x7fff;
									}
								}
								mPixel[i, j] = (short)difference;
							}
						}
						ZeroLevel = RawZeroLevel * 0.5;
					}
					else
					{
						if(RawPixel8 != null)
						{	// 8 bit wide data
							for(i = 0; i < mPixel.GetLength(0); i++)
							{
								int k = RawBytesPerRow * i;
								for(j = 0; j < mPixel.GetLength(1); j++)
								{
									// An 8-bit value of 10 becomes 1280; with a background of 2000
									// the stored pixel is -720.
									difference = (*(mRawPixel8 + j + k) * 128) - mBackgroundFrame.Pixel[i, j];
									if(difference < -0x8000)
									{
										difference = -0x8000;
									}
									else
									{
										if(difference > 0x7fff)
										{
											difference = 0x7fff;
										}
									}
									mPixel[i,j] = (short)difference;
								}
							}
							ZeroLevel = RawZeroLevel * 128.0;
						}
						else
						{
							return;
						}
					}
				}
				BackgroundSubtracted = true;
				PixelValid = true;
			}
		}

	}	// SingleVideoFrame
}
