/*
 * Logging contract with debug and info levels, plus warning and error levels that take either text
 * or an exception.
 */
using System;

namespace Belrevex.HR.Core.Contracts
{
    public interface ILogprovider
    {
        void Debug(string message);

        void Info(string message);

        void Warn(string error);

        void Warn(Exception ex);

        void Err(string error);

        void Err(Exception ex);
    }
}
