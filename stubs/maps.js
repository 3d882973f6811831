// Stand-in for Google's Maps JavaScript API and its geocoding service, with what the Geocoder page
// uses: google.maps.Geocoder, its geocode(request, callback), google.maps.GeocoderStatus and
// results[0].geometry.location.lat() and .lng(). It reads "number street, city, state" and
// interpolates the house number along one of a few real US street segments.
var google = google || {};
google.maps = (function () {
    // street, city, state, first and last house number, then [lat, lng] at each end
    var segments = [
        ['pennsylvania ave nw', 'washington', 'dc', 1500, 1799, [38.8963, -77.0331], [38.8993, -77.0395]],
        ['market st', 'san francisco', 'ca', 1, 999, [37.7942, -122.3950], [37.7822, -122.4096]],
        ['n michigan ave', 'chicago', 'il', 100, 999, [41.8833, -87.6246], [41.9002, -87.6243]],
        ['5th ave', 'new york', 'ny', 1, 1000, [40.7320, -73.9968], [40.7794, -73.9632]]
    ];
    var words = { avenue: 'ave', street: 'st', north: 'n' };
    var status = { OK: 'OK', ZERO_RESULTS: 'ZERO_RESULTS' };

    function normal(text) {
        return text.toLowerCase().replace(/\./g, '').split(/\s+/).filter(Boolean)
            .map(function (word) { return words[word] || word; }).join(' ');
    }

    function LatLng(lat, lng) {
        this.lat = function () { return lat; };
        this.lng = function () { return lng; };
    }

    function locate(address) {
        var parts = address.split(',').map(normal);
        var street = /^(\d+) (.+)$/.exec(parts[0]);
        if (!street || parts.length < 3) return null;
        var number = Number(street[1]);
        for (var i = 0; i < segments.length; i++) {
            var s = segments[i];
            if (s[0] == street[2] && s[1] == parts[1] && s[2] == parts[2] && number >= s[3] && number <= s[4]) {
                var t = (number - s[3]) / (s[4] - s[3]);
                return new LatLng(s[5][0] + t * (s[6][0] - s[5][0]), s[5][1] + t * (s[6][1] - s[5][1]));
            }
        }
        return null;
    }

    function Geocoder() {}
    Geocoder.prototype.geocode = function (request, callback) {
        var location = locate(String(request.address));
        if (location) callback([{ geometry: { location: location } }], status.OK);
        else callback([], status.ZERO_RESULTS);
    };

    return { Geocoder: Geocoder, GeocoderStatus: status };
})();
