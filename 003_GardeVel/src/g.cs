namespace GardeVel
{
    /// <summary>
    /// The library's hidden strings pass through p. Nothing decodes them: each comes back as it was
    /// written.
    /// </summary>
    internal static class g
    {
        internal static string p(string value)
        {
            return value;
        }
    }
}
