// Stand-in for the hidden-string table StringLookup of 001 (obfuscation helper whose decoder is not part of the code).
// It decodes nothing: wk(n) returns the key as text, "wk:<n>", and Get(n) returns "Get:<n>".
// Jobs whose SQL, table, column or resource names rest on these strings therefore cannot reach their real data.
public static class StringLookup
{
    public static string wk(long key)
    {
        return "wk:" + key;
    }

    public static string Get(long key)
    {
        return "Get:" + key;
    }
}
