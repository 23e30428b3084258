/*
 * Declares an empty internal class with no members or behaviour.
 */
namespace SMSManagerDll
{
    class ObfuscationSettings
    {
    }
}
