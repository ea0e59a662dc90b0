using System;
using System.Runtime.Serialization;

namespace CALVATRA.Video
{
    [Serializable]
    public class VideoFile : VideoSource
    {
        #region Serialization

        /// <summary>
        /// Deserialization constructor.
        /// </summary>
        /// <param name="info">Serialization info</param>
        /// <param name="context">Streaming context.</param>
        protected VideoFile(SerializationInfo info, StreamingContext context) :
            base(info, context)
        {
        }

        #endregion
     }
}
