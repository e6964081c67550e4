using System;

namespace TeldaLor.PcLink.Exceptions
{
    /// <summary>
    /// The meter answered the command with a refusal (NAK): this model does not have it. Callers
    /// compare the full type name "TeldaLor.PcLink.Exceptions.NotSupportCommand".
    /// </summary>
    public class NotSupportCommand : Exception
    {
        public NotSupportCommand(string message) : base(message)
        {
        }
    }

    /// <summary>A port or device could not be opened with the given settings.</summary>
    public class CreateConnectionException : Exception
    {
        public CreateConnectionException(string message) : base(message)
        {
        }
    }

    /// <summary>An argument could not be turned into a command.</summary>
    public class ParameterException : Exception
    {
        public ParameterException(string message) : base(message)
        {
        }
    }
}
