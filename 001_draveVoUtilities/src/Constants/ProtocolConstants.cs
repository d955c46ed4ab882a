/*
 * Protocol command codes kept as shared string constants.
 */
using System;

namespace draveVo.Utilities.Constants
{
    public class ProtocolConstants
    {
        public const String ECHO = "EC";
        public const String KICK = "KICK";
        public const String REGISTER = "REG";
        public const String UNREGISTER = "UNREG";
    }
}
