/*
 * Maps the logging contract onto TraceLog with two levels. Debug goes through Info to LogInfo.
 * Both Warn overloads go through Err to LogError or LogException. Every call passes an empty
 * string as the second argument.
 */
using Belrevex.HR.Core.Contracts;

using BELREVEX.Sanktionslisten.Core.Shared.Logging;

using System;

namespace LogBridge
{
    internal class TraceLogProvider : ILogprovider
    {
        public void Debug(string message)
        {
            Info(message);
        }

        //wrappt nur den aufruf, sorgt für bessere aufsplittung langfrisitg
        public void Info(string message)
        {
            TraceLog.LogInfo(message, "");
        }

        public void Warn(string message)
        {
            Err(message);
        }

        public void Warn(Exception exception)
        {
            Err(exception);
        }

        public void Err(string message)
        {
            TraceLog.LogError(message, "");
        }

        public void Err(Exception exception)
        {
            TraceLog.LogException(exception, "");
        }
    }
}
