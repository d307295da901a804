/*
 * Empty attribute class with no members or usage restrictions.
 */
using System;

class CoverageExcludeAttribute : Attribute
{
}
