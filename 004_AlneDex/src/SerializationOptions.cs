/*
 * Options passed to ResultsSerializer's converter; SerializeISO8601 defaults to true.
 */
using System;

namespace AlneDex
{
    public class SerializationOptions
    {
        public bool SerializeISO8601 { get; set; } = true;

        public DateTimeKind? DefaultDateTimeKind { get; set; }
    }
}
