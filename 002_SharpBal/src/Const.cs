/*
 * Control characters of the scale protocol: the request, the frame markers and the terminator.
 */
namespace SharpBal
{
    public static class Const
    {
        public const int ENQ = 0x05;
        public const int STX = 0x02;
        public const int ETX = 0x03;
        public const int CR = 0x0D;
    }
}
