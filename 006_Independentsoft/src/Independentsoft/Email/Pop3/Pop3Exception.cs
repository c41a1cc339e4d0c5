/*
 * Exception carrying only a message string, derived from ApplicationException rather than
 * Exception directly.
 */
using System;

namespace Independentsoft.Email.Pop3 {
public class Pop3Exception : ApplicationException
{
    public Pop3Exception(string message) : base(message)
    {
    }

    } }
