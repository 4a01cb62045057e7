/*
 * Declares a notification delegate that takes only EventArgs and has no sender argument.
 */
namespace Jalvanor.Site
{
    using System;

    public delegate void SitesModifiedDelegate(EventArgs e);
}
