/*
 * Holds camera identity, a minute/second/millisecond time value, and one camera setting with its
 * value, auto flag, limits and physical value. SettingStruct can be compared field by field,
 * copied into a new object, or copied into an existing one.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing.Imaging;
using ColorTable;
using Microsoft.VisualC;

namespace CALVATRA.Video
{
    #region CameraInfo Class
    [Serializable]
    [MiscellaneousBits(1)]
    public class CameraInfo
    {
        #region Variable Declarations
        public System.Type CppCameraClass;
        public string Model;
        public string SerialNumber;
        public bool IsRunning;

        #endregion
    }
    #endregion

    #region PTime Class
    [Serializable]
    [MiscellaneousBits(1)]
    public class PTime
    {
        #region Variable Declarations
        public int Minute;
        public int Second;
        public int Millisecond;

        #endregion

    }
    #endregion

    #region SettingStruct Class
    [Serializable]
    [MiscellaneousBits(1)]
    public class SettingStruct : ICloneable
    {
        #region Variable Declarations
        public int Value;
        public bool Auto;
        public int Min;
        public int Max;
        public double Physical;

        /// <summary>
        /// Compares all five fields with exact equality, including the double Physical; o must not
        /// be null. The result is marshaled as a one-byte bool.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public bool Equals(SettingStruct o)
        {
            if (o.Value != Value)
                return false;
            if (o.Auto != Auto)
                return false;
            if (o.Min != Min)
                return false;
            if (o.Max != Max)
                return false;
            if (o.Physical != Physical)
                return false;
            return true;
        }

        /// <summary>
        /// Every field is a value type, so the shallow copy shares nothing with the source.
        /// </summary>
        public virtual object Clone()
        {
            return MemberwiseClone();
        }

        /// <summary>
        /// Overwrites this object's fields in place, so every holder of this reference sees the new
        /// values, unlike Clone.
        /// </summary>
        public void MemberwiseUpdate(SettingStruct from)
        {
            Value = from.Value;
            Auto = from.Auto;
            Min = from.Min;
            Max = from.Max;
            Physical = from.Physical;
        }
        #endregion
    }

    #endregion
}
