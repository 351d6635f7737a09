/*
 * Keeps a plain-text log file and a small name=value settings file for the application. The log
 * lives in the folder named by the TempPath setting. ET_GetTempPath reads that setting through
 * ET_ReadSetting. When it is blank or names a missing folder, ET_GetTempPath calls
 * ET_SetWinTempPath, which trims the system temp path with ET_GetTrueWinTemp, creates an ET_Temp
 * subfolder and saves it with ET_WriteSetting. The ETO_ methods resolve the temp folder again on
 * every call, then create, append to, truncate or read the log. Exceptions are caught: callers get
 * false or an empty string, and the log write and clear methods also show a message box.
 */
using System;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ralleTra
{
    /// <summary>
    /// StandardModule marks the class as a Visual Basic module, so Visual Basic callers can use its
    /// members without naming the class.
    /// </summary>
    [Microsoft.VisualBasic.CompilerServices.StandardModule]
    internal sealed class ETLogs
    {
        /// <summary>
        /// Adds an entry to the Log File.
        /// </summary>
        /// <param name="sMessage">The message to Log.  </param>
        /// <param name="sFunction">The Function the message was generated in  </param>
        /// <param name="bDate">If True adds timestrings to the Log.  </param>
        /// <returns> True on success, false otherwise.</returns>
        internal static bool ETO_WriteLogEntry(ref string sMessage, ref string sFunction, bool bDate = false)
        {
            try
            {
                // The folder is resolved again on every call, so a changed TempPath setting takes
                // effect with the next entry.
                string sTempPath = ET_GetTempPath();
                // Backslashes become the platform separator, so on Linux a TempPath of
                // /tmp/ET_Temp gives /tmp/ET_Temp/VelriVan.log.
                string sLogFile = (sTempPath + @"\VelriVan.log").Replace('\\', Path.DirectorySeparatorChar);
                var oTempDir = new DirectoryInfo(sTempPath);

                // Bit 1 of the attributes is FileAttributes.ReadOnly; a read-only temp folder
                // stops the write before any file is touched.
                if (((int)oTempDir.Attributes & 1) > 0)
                {
                    Microsoft.VisualBasic.Interaction.MsgBox("The temp path folder is read-only!!!", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                    return false;
                }

                var oFileInfo = new FileInfo(sLogFile);
                // A missing log is first created with the same two-line heading that ETO_ClearLog
                // writes, and the entry is appended after it.
                if (!oFileInfo.Exists)
                {
                    using (var sw = File.CreateText(sLogFile))
                    {
                        sw.WriteLine("Begin log  Date: " + Conversions.ToString(DateAndTime.Today) + "  Time: " +
                                     Conversions.ToString(DateAndTime.TimeOfDay));
                        sw.WriteLine("======================================================");
                        sw.Close();
                    }

                    // FileInfo caches the state it read when Exists was checked, so a fresh
                    // instance is needed for IsReadOnly to describe the file just created.
                    oFileInfo = new FileInfo(sLogFile);
                }

                if (oFileInfo.IsReadOnly)
                {
                    Microsoft.VisualBasic.Interaction.MsgBox("Log file is read only!!!", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                    return false;
                }

                // Each entry is one line: sMessage "Saved" and sFunction "Export" give "Saved
                // Export", and with bDate the date and time follow on the same line.
                using (var sw = File.AppendText(sLogFile))
                {
                    if (bDate)
                        sw.WriteLine(sMessage + "  " + sFunction + "  Date: " + Conversions.ToString(DateAndTime.Today) +
                                     "  Time: " + Conversions.ToString(DateAndTime.TimeOfDay));
                    else
                        sw.WriteLine(sMessage + "  " + sFunction);

                    sw.Close();
                }

                return true;
            }
            catch (Exception ex)
            {
                // Any exception, including one from the path or attribute lookups above, ends here
                // with a message box and false; the exception itself is not recorded.
                Microsoft.VisualBasic.Interaction.MsgBox("Error trying to write to log file!!!", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                return false;
            }
        }

        /// <summary>
        /// Erases the Log File and writes a begin log heading.
        /// </summary>
        /// <returns> True on success, false otherwise.</returns>
        internal static bool ETO_ClearLog()
        {
            try
            {
                string sTempPath = ET_GetTempPath();
                string sLogFile = (ET_GetTempPath() + @"\VelriVan.log").Replace('\\', Path.DirectorySeparatorChar);
                var oFileInfo = new FileInfo(sLogFile);
                var oTempDir = new DirectoryInfo(sTempPath);

                // An existing log must be writable; File.CreateText then truncates it, so all
                // earlier entries are lost and only the heading remains.
                if (oFileInfo.Exists)
                {
                    if (oFileInfo.IsReadOnly)
                    {
                        Microsoft.VisualBasic.Interaction.MsgBox("Log file is read only!!!", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                        return false;
                    }

                    using (var sw = File.CreateText(sLogFile))
                    {
                        sw.WriteLine("Begin log  Date: " + Conversions.ToString(DateAndTime.Today) + "  Time: " +
                                     Conversions.ToString(DateAndTime.TimeOfDay));
                        sw.WriteLine("======================================================");
                        sw.Close();
                    }
                }
                else
                {
                    // The folder read-only check runs only when a new file has to be created; an
                    // existing writable log is reset without it.
                    if (((int)oTempDir.Attributes & 1) > 0)
                    {
                        Microsoft.VisualBasic.Interaction.MsgBox("The temp path folder is read-only!!!", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                        return false;
                    }

                    using (var sw = File.CreateText(sLogFile))
                    {
                        // write a line of text to the file
                        sw.WriteLine("Begin log  Date: " + Conversions.ToString(DateAndTime.Today) + "  Time: " +
                                     Conversions.ToString(DateAndTime.TimeOfDay));
                        sw.WriteLine("======================================================");
                        sw.Close();
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                Microsoft.VisualBasic.Interaction.MsgBox("Error trying to clear the log file!!!", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                return false;
            }
        }

        /// <summary>
        /// Reads the Log file.
        /// </summary>
        /// <param name="strLog">Receives the text of the Log.</param>
        /// <returns> True on success, false otherwise.</returns>
        internal static bool ETO_ReadLog(ref string strLog)
        {
            // strLog is assigned only on success, so when the method returns false the caller's
            // value is left as it was.
            string strRead = string.Empty;

            try
            {
                string sTempPath = ET_GetTempPath();
                string sLogFile = (ET_GetTempPath() + @"\VelriVan.log").Replace('\\', Path.DirectorySeparatorChar);
                var oFileInfo = new FileInfo(sLogFile);

                if (oFileInfo.Exists)
                {
                    // Each line is prefixed with CR LF, so the result starts with a line break: a
                    // log holding lines A and B yields CRLF A CRLF B.
                    using (var sr = oFileInfo.OpenText())
                    {
                        while (sr.Peek() >= 0) strRead = strRead + Constants.vbCrLf + sr.ReadLine();
                        sr.Close();
                        strLog = strRead;
                        return true;
                    }
                }

                // A missing log is not created here; the method just reports false.
                return false;
            }
            catch (Exception ex)
            {
                // Read errors return false silently, with no message box, unlike the write and
                // clear methods.
                return false;
            }
        }

        /// <summary>
        /// Gets the user's temp path. This path may have been customized by the user so it may not just be the
        /// path returned by the dotNet and VBA GetTempPath funtions.
        /// </summary>
        /// <returns>The path on success, an empty string otherwise.</returns>
        internal static string ET_GetTempPath()
        {
            bool bRet;

            try
            {
                System.IO.DirectoryInfo oDir;
                string sSetting = String.Empty;

                // An empty setting, or a setting naming a missing folder, triggers
                // ET_SetWinTempPath and a re-read. If that also fails, the empty string is
                // returned and callers build "\VelriVan.log", a path at the root of the
                // current drive.
                sSetting = ET_ReadSetting("TempPath");

                // CompareString with false compares ordinally, so only a truly empty setting takes
                // this branch; a setting of spaces goes to the folder check instead.
                if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(sSetting, String.Empty, false) ==
                    0)
                {
                    bRet = ET_SetWinTempPath();
                    // The re-read follows ET_ReadSetting's lookup order, so a TempPath in the
                    // shared file under CommonApplicationData wins over the value just written to
                    // the per-user file.
                    sSetting = ET_ReadSetting("TempPath");
                }
                else
                {
                    // A setting naming an existing folder is returned as is; whether it is
                    // writable is checked later by the log methods.
                    oDir = My.MyProject.Computer.FileSystem.GetDirectoryInfo(sSetting);
                    if (!oDir.Exists)
                    {
                        bRet = ET_SetWinTempPath();
                        // The re-read value is returned without checking again that its folder
                        // exists.
                        sSetting = ET_ReadSetting("TempPath");
                    }
                }

                return sSetting;
            }
            catch (Exception ex)
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Reads the value of a setting from a user account level text file.
        /// </summary>
        /// <param name="sName">The name of the setting to read.</param>
        /// <returns>The value of the setting (success) or a blank string (failure).</returns>
        internal static string ET_ReadSetting(string sName)
        {
            string sValue = String.Empty;

            try
            {
                string[] sData;
                Microsoft.VisualBasic.FileIO.TextFieldParser oTextRead;
                // The machine-wide file under CommonApplicationData is consulted first; if it
                // exists, its result is returned even when the name is absent, and the per-user
                // file is not read.
                string sLocal = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                string sPath = (sLocal + @"\ETSpatialTechniques\VelriVan\CYVOVO_data.cfg").Replace('\\', Path.DirectorySeparatorChar);
                var oConfigFile = new FileInfo(sPath);

                if (oConfigFile.Exists)
                {
                    using (oTextRead = new Microsoft.VisualBasic.FileIO.TextFieldParser(sPath))
                    {
                        oTextRead.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited;
                        // Each line is split on '=', so in TempPath=C:\X field 0 is the name and
                        // field 1 the value; text after a second '=' lands in a third field and is
                        // not returned.
                        oTextRead.SetDelimiters("=");

                        // Every line is scanned without stopping, so when a name appears twice the
                        // last value wins; names are matched case-sensitively.
                        while (!oTextRead.EndOfData)
                        {
                            sData = oTextRead.ReadFields();
                            // A matching line with no '=' has a single field, so sData[1] throws
                            // and the catch returns an empty string.
                            if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(sData[0], sName, false) ==
                                0)
                                sValue = sData[1];
                        }
                    }

                    return sValue;
                }

                // The per-user file under LocalApplicationData is the fallback, and it is the only
                // file ET_WriteSetting updates.
                string sAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
                string sUserPath = (sAppData + @"\ETSpatialTechniques\VelriVan\CYVOVO_data.cfg").Replace('\\', Path.DirectorySeparatorChar);
                oConfigFile = new FileInfo(sUserPath);

                sPath = sUserPath;
                if (oConfigFile.Exists)
                {
                    using (oTextRead = new Microsoft.VisualBasic.FileIO.TextFieldParser(sPath))
                    {
                        oTextRead.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited;
                        oTextRead.SetDelimiters("=");

                        while (!oTextRead.EndOfData)
                        {
                            sData = oTextRead.ReadFields();
                            if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(sData[0], sName, false) ==
                                0)
                                sValue = sData[1];
                        }
                    }
                }

                return sValue;
            }
            catch (Exception ex)
            {
                // A missing setting, a missing file and a read error all give the same empty
                // string.
                return string.Empty;
            }
        }

        /// <summary>
        /// Attempts to set the tempfolder as determined from windows and stores it as the TempPath setting.
        /// </summary>
        internal static bool ET_SetWinTempPath()
        {
            System.IO.DirectoryInfo oTempDir;

            try
            {
                // ET_GetTrueWinTemp then cuts this path back to its first Temp or tmp segment.
                string sTemp = My.MyProject.Computer.FileSystem.SpecialDirectories.Temp;
                string sPath = ET_GetTrueWinTemp(sTemp);
                // An empty or all-space result means no Temp or tmp segment was found in the path.
                if ((Strings.Len(Strings.Trim(sPath)) == 0))
                {
                    Microsoft.VisualBasic.Interaction.MsgBox("Could not set temp folder!!! Please use the Settings menu item to set it to a writable location", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                    return false;
                }

                oTempDir = My.MyProject.Computer.FileSystem.GetDirectoryInfo(sPath);
                if (!oTempDir.Exists)
                {
                    Microsoft.VisualBasic.Interaction.MsgBox("Could not set temp folder!!! Please use the Settings menu item to set it to a writable location", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                    return false;
                }

                // Bit 1 is the read-only attribute; a read-only folder is rejected rather than
                // saved as TempPath.
                if (((int)oTempDir.Attributes & 1) > 0)
                {
                    Microsoft.VisualBasic.Interaction.MsgBox("Could not set temp folder!!! Please use the Settings menu item to set it to a writable location", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                    return false;
                }

                // CreateSubdirectory returns normally when ET_Temp already exists, so repeated
                // calls succeed; the saved setting points at this subfolder, not at the Temp
                // folder itself.
                oTempDir.CreateSubdirectory("ET_Temp");
                ET_WriteSetting("TempPath", (sPath + @"\ET_Temp").Replace('\\', Path.DirectorySeparatorChar));

                return true;
            }
            catch (Exception ex)
            {
                // Exceptions here, such as one from CreateSubdirectory, return false without a
                // message box.
                return false;
            }
        }

        /// <summary>
        /// Writes a setting to a user account level text file.
        /// </summary>
        /// <param name="sName">The name of the setting to write.</param>
        /// <param name="sValue">The value of the setting.</param>
        /// <returns>True (success) or False (failure).</returns>
        internal static bool ET_WriteSetting(string sName, string sValue)
        {
            try
            {
                bool bExists;
                string key;
                // Settings are written only to the per-user file under LocalApplicationData, even
                // though ET_ReadSetting checks the shared file first.
                string sLocal = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
                // Holds every name=value pair of the file, so the whole file can be rewritten with
                // one entry changed or added.
                var dict = new System.Collections.Generic.Dictionary<string, string>();
                string sPath = (sLocal + @"\ETSpatialTechniques\VelriVan\CYVOVO_data.cfg").Replace('\\', Path.DirectorySeparatorChar);
                var oConfigFile = new FileInfo(sPath);

                bExists = false;
                if (oConfigFile.Exists)
                {
                    Microsoft.VisualBasic.FileIO.TextFieldParser oTextRead;

                    using (oTextRead = new Microsoft.VisualBasic.FileIO.TextFieldParser(sPath))
                    {
                        oTextRead.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited;
                        oTextRead.SetDelimiters("=");
                        while (!oTextRead.EndOfData)
                        {
                            string[] fields = oTextRead.ReadFields();
                            // Add throws on a repeated name, and fields[1] throws on a line
                            // without '='; either case reaches the catch and returns false before
                            // the file is deleted.
                            dict.Add(fields[0], fields[1]);
                        }
                    }

                    // Names are matched case-sensitively, and the loop stops at the first match,
                    // so an existing entry is changed in place rather than added again.
                    foreach (var currentKey in dict.Keys)
                    {
                        key = currentKey;
                        if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(key, sName, false) == 0)
                        {
                            dict[key] = sValue;
                            bExists = true;
                            break;
                        }
                    }

                    if (!bExists) dict.Add(sName, sValue);
                    // The file is deleted and then written anew from the dictionary, one
                    // name=value line per entry.
                    My.MyProject.Computer.FileSystem.DeleteFile(sPath);

                    using (var sw = File.CreateText(sPath))
                    {
                        foreach (var currentKey1 in dict.Keys)
                        {
                            key = currentKey1;
                            sw.WriteLine(key + "=" + dict[key]);
                        }
                    }
                }
                else
                {
                    var oDir = new DirectoryInfo(sLocal);
                    // CreateSubdirectory builds both nested folders at once if they are missing,
                    // so the first write on a new account can create the file.
                    oDir.CreateSubdirectory(@"ETSpatialTechniques\VelriVan".Replace('\\', Path.DirectorySeparatorChar));

                    using (var sw = File.CreateText(sPath))
                        sw.WriteLine(sName + "=" + sValue);
                }

                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary>
        /// Attempts to get the actual Temp folder value from a path in a user account by cutting the path
        /// after its first Temp folder.
        /// </summary>
        /// <param name="sPath">The path to resolve.</param>
        /// <returns>The Temp folder path on success, an empty string otherwise.</returns>
        internal static string ET_GetTrueWinTemp(string sPath)
        {
            try
            {
                int I;
                bool bFound;
                // For example, C:\Users\x\AppData\Local\Temp\2 splits into seven segments; the
                // last, 2, is not Temp, so the loop rebuilds C:\Users\x\AppData\Local\Temp and
                // stops there.
                string[] sFullPath = Strings.Split(sPath, Path.DirectorySeparatorChar.ToString());
                I = Information.UBound(sFullPath, 1);
                bFound = false;

                string sCurrent = sFullPath[I];
                // On Linux, /tmp/abc splits into an empty first segment, tmp and abc, so sNewPath
                // starts empty and the loop yields /tmp.
                string sNewPath = sFullPath[0];
                // The temp folder is named Temp on Windows and tmp on Linux (/tmp).
                if ((Strings.UCase(sCurrent) != "TEMP" && Strings.UCase(sCurrent) != "TMP"))
                {
                    sNewPath = sFullPath[0];
                    // Segments are appended up to and including the first Temp or tmp, compared in
                    // upper case so Temp, TEMP and tmp all match; later segments are dropped.
                    for (int J = 1; J <= I; J++)
                    {
                        sNewPath = sNewPath + Path.DirectorySeparatorChar + sFullPath[J];
                        if ((Strings.UCase(sFullPath[J]) == "TEMP" || Strings.UCase(sFullPath[J]) == "TMP"))
                        {
                            bFound = true;
                            break;
                        }
                    }
                }
                else
                {
                    // A path whose last segment is already Temp or tmp is returned unchanged.
                    bFound = true;
                    sNewPath = sPath;
                }

                if (bFound)
                {
                    return sNewPath;
                }

                // With no Temp or tmp segment at all, the empty result makes ET_SetWinTempPath
                // give up and show its message.
                return "";
            }
            catch (Exception ex)
            {
                return string.Empty;
            }
        }
    }
}
