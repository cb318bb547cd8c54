/*
 * Carries one outcome as three fields, Success, MessageCode and MessageText, which each setter
 * writes together; several response classes inherit it so their payload travels with this status.
 */
using System;

namespace ProcessLayerDef {
    public class APIMessage
    {
        /// <summary>
        /// Success is 1 only after setMessageComplete and 0 after every other setter; a fresh
        /// instance also has 0 and 0 but a null MessageText.
        /// </summary>
        public int Success;
        public int MessageCode;
        public string MessageText;

        public void setMessageNoResponse()
        {
            MessageCode = 0;
            Success = 0;
            MessageText = "No Response";
        }

        public void setMessageComplete()
        {
            MessageCode = 1;
            Success = 1;
            MessageText = "Complete";
        }

        public void setMessageUndefinedProblems(string errorStr)
        {
            MessageCode = 2;
            Success = 0;
            MessageText = errorStr;
        }

        /// <summary>
        /// Puts the exception's message on a new line after errorStr, so ex must not be null.
        /// </summary>
        public void setMessageUndefinedProblems(string errorStr, Exception ex)
        {
            MessageCode = 2;
            Success = 0;
            MessageText = errorStr + Environment.NewLine + ex.Message;
        }

        public void setMessageAssetNotExist()
        {
            MessageCode = 5002;
            Success = 0;
            MessageText = "Asset does not exist";
        }
        
        public void setMessageNoTestDataAvailable()
        {
            MessageCode = 5005;
            Success = 0;
            MessageText = "No test data available";
        }
    }
}
