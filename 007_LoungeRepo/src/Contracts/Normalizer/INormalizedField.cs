/*
 * One named field value of a normalized object.
 */
using System;

namespace LoungeRepo.Contracts.Normalizer
{
    public interface INormalizedField
    {
        String Name { get; }
        Object Value { get; }
    }
}
