/*
 * Rewrites type names during binary deserialization so objects saved under the BC101, BC201 or
 * BeamStarUSB camera classes are created as VideoFile.
 */
namespace CALVATRA.Video
{
    using System;
    using System.Runtime.Serialization;
    using System.Reflection;

    public sealed class VideoDeserializationBinder : SerializationBinder 
    {
        public override Type BindToType(string assemblyName, string typeName)
        {
            string execAssem = base.GetType().Assembly.FullName; 

            // Substring replacement, so CALVATRA.Video.BC201 becomes CALVATRA.Video.VideoFile;
            // assemblyName is not passed on.
            typeName = typeName.Replace("BC101", "VideoFile");
            typeName = typeName.Replace("BC201", "VideoFile");
            typeName = typeName.Replace("BeamStarUSB", "VideoFile");
            

            return Type.GetType(typeName);


        }
    }

}
