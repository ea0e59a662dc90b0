/*
 * Averages a run of camera frames. ZeroTheAccumulator clears an integer sum grid, and GatherFrame
 * adds each newly numbered frame's raw pixels on the same scale SingleVideoFrame uses and copies
 * that frame's settings. The Pixel getter divides the sums by the frame count, optionally
 * subtracts a background, and caches the result. A frame whose serial number matches the last one
 * gathered is ignored, so delivering the same frame twice counts it once.
 */
using System;
using System.Collections;
using System.Windows.Forms;

using CALVATRA.Video;

#pragma warning disable 414, 219
namespace CALVATRA.Video
{
	/// <summary>
	/// BlockAverageVideoFrame accumulates VideoFrame's, and supplies an 
	/// average of all the gathered VideoFrame's
	/// </summary>
	public class BlockAverageVideoFrame : VideoFrame
	{
		/// <summary>
		/// Per-pixel sums; an int holds more than 65000 frames of the largest scaled value, 32767.
		/// </summary>
		private int[,] mAccumulator;
		private int mFrameCount;
		/// <summary>
		/// Time stamp and serial number of the first frame gathered since the count was last zero.
		/// </summary>
		private DateTime mInitialTime;
		private int mInitialSerialNumber;

		/// <summary>
		/// *** default constructor ***
		/// </summary>
		public BlockAverageVideoFrame()
		{
			mDataCache = new SortedList();
			mSDataCache = SortedList.Synchronized(mDataCache);
			mPixelValid = false;
		}

		/////////////////////////////////   functions   /////////////////////////////////////
		public BlockAverageVideoFrame ShallowCopy()
		{
			return (BlockAverageVideoFrame)this.MemberwiseClone();	// ShallowCopy
		}

		/// <summary>
		/// Reuses the grid when its size matches and otherwise allocates a zeroed one; either way
		/// the count restarts.
		/// </summary>
		public void ZeroTheAccumulator()
		{
			if(mAccumulator != null && mAccumulator.GetLength(0) == mHeight &&
			   mAccumulator.GetLength(1) == mWidth)
			{
				int i, j;

				for(i = 0; i < mAccumulator.GetLength(0); i++)
				{
					for(j = 0; j < mAccumulator.GetLength(1); j++)
					{
						mAccumulator[i, j] = 0;
					}
				}
			}
			else
			{
				mAccumulator = new int[mHeight, mWidth];
				mAccumulator.Initialize();
			}
			mFrameCount = 0;
			mPixelValid = false;
		}

		public unsafe void GatherFrame(SingleVideoFrame frame)
		{
			// accumulates pixel values
			int j, f, k, g, row;
			
			// A size change discards the earlier sums and restarts the count.
			if(mAccumulator == null || mAccumulator.GetLength(0) != frame.Height || mAccumulator.GetLength(1) != frame.Width)
			{
				mAccumulator = new int[frame.Height, frame.Width];
				mAccumulator.Initialize();
				mFrameCount = 0;
			}

			if(mFrameCount == 0)
			{
				mInitialTime = frame.TimeStamp;
				mInitialSerialNumber = frame.SerialNumber;
			}
			mWidth = frame.Width;
			mHeight = frame.Height;
			// Only a new serial number is added; geometry, calibration, settings and background
			// are taken from that latest frame.
			if(frame.SerialNumber != mSerialNumber)
			{
				mSerialNumber = frame.SerialNumber;
				mPixelWidth = frame.PixelWidth;
				mPixelHeight = frame.PixelHeight;
				mXOffCenter = frame.XOffCenter;
				mYOffCenter = frame.YOffCenter;
				mXMagnification = frame.XMagnification;
				mYMagnification = frame.YMagnification;
				mEnergyDensityMultiplier = frame.EnergyDensityMultiplier; 
				mShutterTime = frame.ShutterTime;
				mGain = frame.Gain_dB; 
				mTimeStamp = frame.TimeStamp;

				// Updates each CameraProperty entry of this frame's settings from the gathered
				// frame with MemberwiseUpdate.
				for(j = 0; j < Enum.GetValues(typeof(CameraProperty)).Length; j++)
				{
					SettingStruct mV, fV;

					mV = (SettingStruct)mSetting[j];
					fV = (SettingStruct)frame.Setting[j];
					mV.MemberwiseUpdate(fV);
				}

				mRawBytesPerRow = frame.RawBytesPerRow;
				mTicks = frame.Ticks;
				mRawZeroLevel = frame.RawZeroLevel; 
				mSubtractBackground = frame.SubtractBackground;
				mBackgroundFrame = frame.Background_Frame;

				if(frame.RawPixel16 != null)
				{	// 16 bit wide data
					for(j = 0; j < mAccumulator.GetLength(0); j++)
					{
						// Uses the same stride and scaling as SingleVideoFrame.Pixel: 16-bit
						// values are halved and 8-bit values multiplied by 128.
						row = mRawBytesPerRow * j / 2;
						for(f = 0; f < mAccumulator.GetLength(1); f++)
						{
							k = row + f;
							mAccumulator[j, f] = mAccumulator[j, f] + ((*((ushort*)frame.RawPixel16 + k)) >> 1);
						}
					}
					mZeroLevel = mRawZeroLevel * 0.5;
				}
				else
				{
					if(frame.RawPixel8 != null)
					{	// 8 bit wide data
						for(j = 0; j < mAccumulator.GetLength(0); j++)
						{
							g = mRawBytesPerRow * j;
							for(f = 0; f < mAccumulator.GetLength(1); f++)
							{
								mAccumulator[j,f] = mAccumulator[j,f] + (*((byte*)frame.RawPixel8 + f + g) * 128);
							}
						}
						mZeroLevel = mRawZeroLevel * 128.0;
					}
					else
					{
						// Throws when the frame has neither buffer, before the count is
						// incremented.
						ApplicationException E;

						E = new ApplicationException("No non-zero pixel pointer");
						E.Source = "Class BlockAverageVideoFrame, Function GatherFrame";
						throw E;
					}
				}
				mFrameCount++;
				mPixelValid = false;
			}
		}

		/////////////////////////////    properties    ///////////////////////////////////

		public override short [,] Pixel
		{
			// Integer division truncates, so sums of 1001 over 4 frames give 250. Reading before
			// any frame is gathered divides by zero and throws. The result stays cached while
			// mPixelValid is set.
			get
			{
				// return short[,] representation of pixel data
				if(mPixelValid)
				{
					return mPixel;
				}
				else
				{
					int x, y;

					if(mPixel == null || mPixel.GetLength(0) != mHeight || mPixel.GetLength(1) != mWidth)
					{
						mPixel = new short[mHeight, mWidth];
						mPixel.Initialize();
					}
					for(x = 0; x < mPixel.GetLength(0); x++)
					{
						for(y = 0; y < mPixel.GetLength(1); y++)
						{
							mPixel[x, y] = (short)(mAccumulator[x, y] / mFrameCount);
						}
					}
					mBackgroundSubtracted = false;
					if(mSubtractBackground)
					{
						SubtractTheBackground();
					}
					mPixelValid = true;
					return mPixel;
				}
			}
		}

		public int FrameCount
		{
			get
			{
				return mFrameCount;
			}
		}

		/////////////////////////////   protected functions   ////////////////////////////
		protected override void SubtractTheBackground()
		{
			// Subtracts in place from the averaged grid, clamping to the short range. A missing or
			// differently sized background leaves the average unchanged and mBackgroundSubtracted
			// false.
			if(mBackgroundFrame != null && mWidth == mBackgroundFrame.Width && mHeight == mBackgroundFrame.Height)
			{
				int i, j, difference;

				for(i = 0; i < mPixel.GetLength(0); i++)
				{
					for(j = 0; j < mPixel.GetLength(1); j++)
					{
						difference = mPixel[i, j] - mBackgroundFrame.Pixel[i, j];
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
				mBackgroundSubtracted = true;
			}
		}

	} // class BlockAverageVideoFrame
} // namespace CALVATRA.Video
