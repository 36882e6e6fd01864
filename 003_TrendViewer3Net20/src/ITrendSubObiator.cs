/*
 * Contract for parts refreshed, updated and registered with a CTrendObiator.
 */
namespace TrendViewer3.Net20 {
    internal interface ITrendSubObiator {
        void Refresh();
        void Update(CTrendObiator.eEventId eventId);
        void Register(CTrendObiator pColleague);
    }
}
