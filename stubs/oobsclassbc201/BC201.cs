/*
 * Stands in for the camera class BC201 of oobsclassbc201.dll, which is not in the tree. The program
 * names it only to list its cameras and to log this assembly's version; no such camera is
 * attached here, so it finds none.
 */
using System.Collections;

namespace CALVATRA.Video
{
    public class BC201
    {
        /// <summary>
        /// The attached cameras, keyed by serial number (UInteger) with a CameraInfo value: none.
        /// </summary>
        public static SortedList EnumerateCameras()
        {
            return new SortedList();
        }
    }
}
