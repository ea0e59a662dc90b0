using System;
using System.Collections;
using System.IO;
using System.Net;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;



namespace CALVATRA.Report
{
    /// <summary>
    /// Keys of a display's image list: the display itself, then its control panel page.
    /// </summary>
    public enum ImageNumEnum
    {
        DisplayImage = 0,
        ControlImage = 1
    }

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
        // Names of the images the page shows, packed by CreateMhtFile.
        ArrayList mImageNames;

        // Public methods.

        public int InitReport()
        {
            // Opens the HTML page in the program's tmp027 folder, where the displays also save
            // their images through GetTmpDirPath; CreateMhtFile later packs both into the report
            // file and DeleteTempDirectory removes the folder.
            try
            {
                mstrTmpDirPath = Path.Combine(System.Windows.Forms.Application.StartupPath, "tmp027");
                Directory.CreateDirectory(mstrTmpDirPath);
                mstrHtmlFileName = Path.Combine(mstrTmpDirPath, "Report.htm");
                mswreport = new StreamWriter(mstrHtmlFileName, false, Encoding.UTF8);
                mImageNames = new ArrayList();
            }
            catch (Exception ex)
            {
                if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogExceptions)
                {
                    CALVATRA.Globals.LogExceptionToErrorLog(ex, this, "InitReport 0");
                }
                return (0);
            }
            return 1;
        }

        public int CreateHeader(strcHeaderInfo HeaderInfo)
        {
            // Starts the page: the title as page title and heading, then the camera, version,
            // date and the user's notes, one line each.

            if (mswreport == null)
            {
                return (0);
            }

            string strTitle = WebUtility.HtmlEncode(HeaderInfo.strTitle);
            mswreport.WriteLine("<html>");
            mswreport.WriteLine("<head>");
            mswreport.WriteLine("<meta http-equiv=\"Content-Type\" content=\"text/html; charset=utf-8\">");
            mswreport.WriteLine("<title>" + strTitle + "</title>");
            mswreport.WriteLine("</head>");
            mswreport.WriteLine("<body>");
            mswreport.WriteLine("<h1>" + strTitle + "</h1>");
            AddTextLine("Camera: " + HeaderInfo.strCameraType);
            AddTextLine("Version: " + HeaderInfo.strVersion);
            AddTextLine("Date: " + DateTime.Now.ToString());
            if (HeaderInfo.strNotes != null && HeaderInfo.strNotes.Trim() != "")
            {
                AddBlankLines(1);
                AddTextLine(HeaderInfo.strNotes);
            }
            AddBlankLines(1);

            return 1;
        }

        public int AddSection(string strSection)
        {
            // Adds a section heading if the report file is open.

            if (mswreport == null)
            {
                return (0);
            }

            mswreport.WriteLine("<h2>" + WebUtility.HtmlEncode(strSection) + "</h2>");

            return 1;
        }

        public int AddName(string strName)
        {
            // Adds the name of a display above its images or text.

            if (mswreport == null)
            {
                return (0);
            }

            mswreport.WriteLine("<h3>" + WebUtility.HtmlEncode(strName) + "</h3>");

            return 1;
        }

        public int AddTextLine(string strText)
        {
            // Adds a line of plain text; line breaks inside it stay line breaks on the page.

            if (mswreport == null)
            {
                return (0);
            }

            string strLine = WebUtility.HtmlEncode(strText).Replace("\r\n", "\n").Replace("\r", "\n");
            mswreport.WriteLine(strLine.Replace("\n", "<br>") + "<br>");

            return 1;
        }

        public int AddBlankLines(int nLines)
        {
            // Adds nLines empty lines.

            if (mswreport == null)
            {
                return (0);
            }

            for (int i = 0; i < nLines; i++)
            {
                mswreport.WriteLine("<br>");
            }

            return 1;
        }

        public int AddImageList(SortedList ImageList)
        {
            // Shows each existing image of the list, in key order, by its name in the temporary
            // folder, and remembers the name for CreateMhtFile.

            if (mswreport == null)
            {
                return (0);
            }

            foreach (object obj in ImageList.Values)
            {
                strcImageDescription Image = (strcImageDescription)obj;
                if (Image.bExists)
                {
                    mswreport.WriteLine("<img src=\"" + Image.strImageName + "\" width=\"" + Image.nWidth +
                        "\" height=\"" + Image.nHeight + "\"><br>");
                    if (!mImageNames.Contains(Image.strImageName))
                    {
                        mImageNames.Add(Image.strImageName);
                    }
                }
            }

            return 1;
        }

        public int CloseHtmlFile()
        {
            // Ends the page and closes the file.

            if (mswreport == null)
            {
                return (0);
            }

            mswreport.WriteLine("</body>");
            mswreport.WriteLine("</html>");
            mswreport.Close();
            mswreport = null;

            return 1;
        }

        public int CreateMhtFile()
        {
            // Packs the closed page and its images into the report file as one MIME
            // multipart/related message, each part base64 encoded. The page's Content-Location
            // is file:///Report.htm, so each image's relative src resolves to its own part.
            string strBoundary = "----=_NextPart_" + Guid.NewGuid().ToString("N");
            string strNewLine = "\r\n";

            try
            {
                StreamWriter swmht = new StreamWriter(mstrReportFileName, false, Encoding.ASCII);
                swmht.NewLine = strNewLine;
                swmht.WriteLine("MIME-Version: 1.0");
                swmht.WriteLine("Content-Type: multipart/related; type=\"text/html\"; boundary=\"" + strBoundary + "\"");
                swmht.WriteLine();
                swmht.WriteLine("This is a multi-part message in MIME format.");
                AddMhtPart(swmht, strBoundary, "text/html; charset=\"utf-8\"", "Report.htm", mstrHtmlFileName);
                foreach (string strImageName in mImageNames)
                {
                    string strType = "image/" + Path.GetExtension(strImageName).TrimStart('.').ToLower();
                    AddMhtPart(swmht, strBoundary, strType.Replace("jpg", "jpeg"), strImageName, Path.Combine(mstrTmpDirPath, strImageName));
                }
                swmht.WriteLine();
                swmht.WriteLine("--" + strBoundary + "--");
                swmht.Close();
            }
            catch (Exception ex)
            {
                if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogExceptions)
                {
                    CALVATRA.Globals.LogExceptionToErrorLog(ex, this, "CreateMhtFile 0");
                }
                return (0);
            }
            return 1;
        }

        private void AddMhtPart(StreamWriter swmht, string strBoundary, string strType, string strName, string strFileName)
        {
            swmht.WriteLine();
            swmht.WriteLine("--" + strBoundary);
            swmht.WriteLine("Content-Type: " + strType);
            swmht.WriteLine("Content-Transfer-Encoding: base64");
            swmht.WriteLine("Content-Location: file:///" + strName);
            swmht.WriteLine();
            swmht.WriteLine(Convert.ToBase64String(File.ReadAllBytes(strFileName), Base64FormattingOptions.InsertLineBreaks));
        }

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

        public int InitReport()
        {
            // Opens the report file named by SetReportFileName, replacing any earlier content.
            try
            {
                mswreport = new StreamWriter(mstrReportFileName, false);
            }
            catch (Exception ex)
            {
                if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogExceptions)
                {
                    CALVATRA.Globals.LogExceptionToErrorLog(ex, this, "InitReport 0");
                }
                return (0);
            }
            return 1;
        }

        public int CreateHeader(strcHeaderInfo HeaderInfo)
        {
            // Writes the title underlined with '=', then the camera, version, date and the user's
            // notes, followed by a blank line.

            if (mswreport == null)
            {
                return (0);
            }

            WriteUnderlined(HeaderInfo.strTitle, '=');
            mswreport.WriteLine("Camera: " + HeaderInfo.strCameraType);
            mswreport.WriteLine("Version: " + HeaderInfo.strVersion);
            mswreport.WriteLine("Date: " + DateTime.Now.ToString());
            if (HeaderInfo.strNotes != null && HeaderInfo.strNotes.Trim() != "")
            {
                mswreport.WriteLine();
                mswreport.WriteLine(HeaderInfo.strNotes);
            }
            mswreport.WriteLine();

            return 1;
        }

        public int AddSection(string strSection)
        {
            // Adds a section heading underlined with '=' if the report file is open.

            if (mswreport == null)
            {
                return (0);
            }

            WriteUnderlined(strSection, '=');

            return 1;
        }

        public int AddName(string strName)
        {
            // Adds the name of a display, underlined with '-'.

            if (mswreport == null)
            {
                return (0);
            }

            WriteUnderlined(strName, '-');

            return 1;
        }

        private void WriteUnderlined(string strText, char chLine)
        {
            mswreport.WriteLine(strText);
            mswreport.WriteLine(new String(chLine, ("" + strText).Length));
        }

        public int AddBlankLines(int nLines)
        {
            // Adds nLines empty lines.

            if (mswreport == null)
            {
                return (0);
            }

            for (int i = 0; i < nLines; i++)
            {
                mswreport.WriteLine();
            }

            return 1;
        }

        public int CloseTextFile()
        {
            // Closes the report file.

            if (mswreport == null)
            {
                return (0);
            }

            mswreport.Close();
            mswreport = null;

            return 1;
        }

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
