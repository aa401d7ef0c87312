// Stand-ins for the string decoders that the resource pieces (Properties/Resources.<FirstKey>To<LastKey>.cs,
// one alphabetical range of keys each) and some inline calls pass numbers (or codes) to, and for the obfuscator's start-up call. The real decoders are absent; nothing is
// decoded here: each returns an opaque placeholder made from the number, so a lookup of that key
// finds no text.
using System.Globalization;

namespace Protection
{
    public static class Placeholder
    {
        public static string From(int number) => "#" + number.ToString(CultureInfo.InvariantCulture);
    }
}

namespace StringProtection
{
    public static class ProtectedStrings
    {
        public static string Get(int number) => Protection.Placeholder.From(number);
    }
}

namespace StringEncryption
{
    public static class StringDecryptor
    {
        public static string Decrypt(int number) => Protection.Placeholder.From(number);
    }
}

namespace ObfuscatedStrings
{
    public static class StringTable
    {
        public static string Get(int number) => Protection.Placeholder.From(number);
    }
}

namespace EncryptedStrings
{
    public static class Store
    {
        public static string Get(int number) => Protection.Placeholder.From(number);
    }
}

namespace StringObfuscation
{
    public static class StringTable
    {
        public static string Get(int number) => Protection.Placeholder.From(number);
    }
}

namespace ObfuscatorRuntime
{
    /// <summary>Start-up call of the absent obfuscator runtime, made first in some constructors: nothing to do.</summary>
    public static class StartupHook
    {
        public static void Initialize()
        {
        }
    }
}

namespace HiddenStrings
{
    public static class HiddenStringTable
    {
        public static string Get(int number) => Protection.Placeholder.From(number);
    }
}

public static class ProtectedStrings
{
    public static string Get(int number) => StringProtection.ProtectedStrings.Get(number);

    public static class Decoder
    {
        public static string GetString(int number) => Protection.Placeholder.From(number);
    }
}

public static class StringTable
{
    public static string Get(int number) => Protection.Placeholder.From(number);

    public static string Get(string number) => "#" + number;
}

/// <summary>Decoder of hidden file names (photo plan).</summary>
public static class DataConvertExtensionClass
{
    public static string ConvertToUTF(int number) => Protection.Placeholder.From(number);
}

/// <summary>Decoder of hidden format texts (result export): the placeholder is made from the code.</summary>
public static class HiddenStringsByCode
{
    public static string Get(string code) => "#" + code;
}

public static class EncodedStrings
{
    public static string Get(int number) => Protection.Placeholder.From(number);
}

public static class StringDecoder
{
    public static string Decode(int number) => Protection.Placeholder.From(number);
}

/// <summary>Decoder of hidden texts that some cable pages call as Lang.GetText(number).</summary>
public static class Lang
{
    public static string GetText(int number) => Protection.Placeholder.From(number);
}

namespace QuareTix.PV.Main.GUI
{
    /// <summary>Hidden texts that a cable page reads as Model.Language[number].</summary>
    public static class Model
    {
        public static readonly HiddenTextTable Language = new HiddenTextTable();
    }

    public sealed class HiddenTextTable
    {
        public string this[int number] => Protection.Placeholder.From(number);
    }
}
