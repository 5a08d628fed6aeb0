/*
 * Three negative markers: None is -1, Room is -2 and Shop is -3. None of them is zero, so
 * default(eTT) names no member.
 */
namespace IxreNix
{
    public enum eTT
    {
        None=-1,
        Room=-2,
        Shop=-3
    }
}
