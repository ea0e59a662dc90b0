using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;



namespace Report
{
    [Serializable]
    public enum ReportTypeEnum
    {
        Full = 0,
        Pass_Fail = 1
    }

    [Serializable]
    public enum ReportFormatEnum
    {
        Text = 0,
        Graphic = 1,
        Mixed = 2
    }
    [Serializable]
    public enum ReportFileEnum
    {
        Mht = 0,
        Text = 1
    }


    [Serializable]
    public class strcReportSettings
    {
        public ReportTypeEnum ReportType;
        public ReportFormatEnum ReportFormat;
        public ReportFileEnum FileType;

        public bool bIncludeCameraSettings;

    }
    [Serializable]
    public class strcImageDescription
    {
        public bool bExists = false;
        public string strImageName;
        public int nWidth;
        public int nHeight;

    }
    [Serializable]
    public class strcHeaderInfo
    {
        public string strTitle;
        public string strCameraType;
        public string strNotes;
        public string strVersion;

    }

    [Serializable]
    public class strcReportGetInfoText
    {
        public string strDisplayText;
        public string strTitle;
        public bool bDisplayInfoExist = false;
        public bool bWriteNoinfo = false;

    }

    [Serializable]

    public class ReportHtml
    {
        // Private data members.
        string mstrTmpDirPath;
        string mstrHtmlFileName;
        string mstrReportFileName;
        StreamWriter mswreport;

        // Public methods.

        public int AddFormatedTextLine(string strText)
        {
            // Adds a line of text to the report
            // if the report file is open.

            if (mswreport == null)
            {
                return (0);
            }

            mswreport.WriteLine(strText);

            return 1;

        }


        public int DeleteTempDirectory()
        {
            try
            {
                Directory.Delete(mstrTmpDirPath, true);
            }
            catch (Exception ex)
            {
                if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogExceptions)
                {
                    CALVATRA.Globals.LogExceptionToErrorLog(ex, this, "DeleteTempDirectory 0");
                }
                return (0);
            }
            return 1;
        }

        // mstrReportFileName accessors.
        public String GetReportFileName()
        {
            return mstrReportFileName;
        }

        public int SetReportFileName(String strReportFileName)
        {
            mstrReportFileName = strReportFileName;
            return (1);
        }

        public String GetTmpDirPath()
        {
            return mstrTmpDirPath;
        }
    }


    [Serializable]

    public class ReportTxt
    {
        // Private data members.
        String mstrReportFileName;
        StreamWriter mswreport;

        // Public methods.

        public int AddTextLine(string strText)
        {
            // Adds a line of text to the report
            // if the report file is open.

            if (mswreport == null)
            {
                return (0);
            }

            mswreport.WriteLine(strText);

            return 1;

        }

        public String GetReportFileName()
        {
            return mstrReportFileName;
        }

        public int SetReportFileName(String strReportFileName)
        {
            mstrReportFileName = strReportFileName;
            return (1);
        }
    }

}
