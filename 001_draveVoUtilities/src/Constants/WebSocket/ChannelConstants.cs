/*
 * Holds the string code used to identify the broadcast channel.
 */
using System;

namespace draveVo.Utilities.Constants.WebSocket
{
    public class ChannelConstants
    {
        public const String BROADCAST = "BC";
    }
}
