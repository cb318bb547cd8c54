/*
 * Appends timestamped entries to a plain text log file whose path the caller passes in. Each
 * method opens the file for appending, or creates it, and writes a separator line with the local
 * date and time. It then writes its own details and closes the file in finally. The overloads
 * differ only in how much context they add after the separator, and no state is kept between
 * calls.
 */
using System;
using System.IO;
using System.Web;

public class errorHandling
{
    public void logging(string trackingString, string strLogFile)
    {
        // The writer is opened before the try, so a failure to open the file reaches the caller
        // and there is nothing to close.
        StreamWriter sw;
        // A StreamWriter opened with append set to true also creates a missing file, so both
        // branches give a writer positioned at the end of the file.
        if (File.Exists(strLogFile))
            sw = new StreamWriter(strLogFile, true);
        else
            sw = File.CreateText(strLogFile);

        try
        {
            sw.WriteLine("================================" + DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToLongTimeString() + "================================");
            sw.WriteLine(trackingString);
        }
        finally
        {
            // The file is flushed and released here, even if a write throws first.
            sw.Close();
        }
    }

    public void ErrorHandling(Exception ex, string strLogFile)
    {
        StreamWriter sw;
        if (File.Exists(strLogFile))
            sw = new StreamWriter(strLogFile, true);
        else
            sw = File.CreateText(strLogFile);

        try
        {
            sw.WriteLine("================================" + DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToLongTimeString() + "================================");
            // Only the outer exception's message, source and stack trace are written; inner
            // exceptions are not.
            sw.WriteLine("MESSAGE : " + ex.Message);
            sw.WriteLine("SOURCE : " + ex.Source);
            sw.WriteLine("STACKTRACE : " + ex.StackTrace);
        }
        finally
        {
            sw.Close();
        }
    }

    public void ErrorHandling(Exception ex, string strLogFile, string strFormName, string strQueryString)
    {
        StreamWriter sw;
        if (File.Exists(strLogFile))
            sw = new StreamWriter(strLogFile, true);
        else
            sw = File.CreateText(strLogFile);

        try
        {
            sw.WriteLine("================================" + DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToLongTimeString() + "================================");
            sw.WriteLine("MESSAGE : " + ex.Message);
            sw.WriteLine("SOURCE : " + ex.Source);
            sw.WriteLine("STACKTRACE : " + ex.StackTrace);
            // The form name and query string are written as given; a null value writes just the
            // label.
            sw.WriteLine("FORM : " + strFormName);
            sw.WriteLine("QUERYSTRING : " + strQueryString);
        }
        finally
        {
            sw.Close();
        }
    }

    public void ErrorHandling(Exception ex, string strLogFile, string strFormName, string strQueryString, string strData)
    {
        StreamWriter sw;
        if (File.Exists(strLogFile))
            sw = new StreamWriter(strLogFile, true);
        else
            sw = File.CreateText(strLogFile);

        try
        {
            sw.WriteLine("================================" + DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToLongTimeString() + "================================");
            sw.WriteLine("MESSAGE : " + ex.Message);
            sw.WriteLine("SOURCE : " + ex.Source);
            sw.WriteLine("STACKTRACE : " + ex.StackTrace);
            sw.WriteLine("FORM : " + strFormName);
            sw.WriteLine("QUERYSTRING : " + strQueryString);
            sw.WriteLine("Data : "+  strData);
        }
        finally
        {
            sw.Close();
        }
    }
}
