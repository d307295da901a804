/*
 * Points to a normalized object by its reference id.
 */
using System;

namespace LoungeRepo.Contracts.Normalizer
{
    public interface INormalizedObjectReference
    {
        String RefId { get; }
    }
}
