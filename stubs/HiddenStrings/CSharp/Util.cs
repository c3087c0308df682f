// Stand-in for Util.GetString_From_ASCII_Codification of 001 (obfuscation helper whose decoder is not part of the code).
// It decodes nothing: it returns the key as text, "ascii:<c1>,<c2>,...".
public static class Util
{
    public static string GetString_From_ASCII_Codification(params int[] codes)
    {
        return "ascii:" + string.Join(",", codes);
    }
}
