/*
 * Marker for methods, which StaThreadEnabledHttpActionInvoker checks for.
 */
using System;

namespace AlneDex
{
    [AttributeUsage(AttributeTargets.Method, AllowMultiple = false, Inherited = true)]    
    public class UseStaThreadAttribute : Attribute
    {
    }
}
