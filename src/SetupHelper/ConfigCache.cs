/*
 * Declares a static, process-wide map from string keys to integer values.
 */
using System;
using System.Collections.Generic;

internal class ConfigCache
{
    internal static Dictionary<String, int> Entries;
}
