/*
 * Stands in for "jQRangeSlider" (~/js/jQAllRangeSliders-min.js), which no package registry serves: the date range slider
 * $(el).dateRangeSlider({bounds: {min, max}, defaultValues: {min, max}, step: {days}, formatter}), built on jQuery UI's
 * range slider, with the two dates shown through the formatter; when the user has moved it, the element gets the event
 * "valuesChanged" with data.values.min and data.values.max as Dates.
 */
(function ($) {
    'use strict';
    var dayMs = 24 * 60 * 60 * 1000;
    $.fn.dateRangeSlider = function (options) {
        var o = $.extend(true, { step: { days: 1 }, formatter: function (d) { return d.toLocaleDateString(); } }, options);
        var start = new Date(o.bounds.min.getFullYear(), o.bounds.min.getMonth(), o.bounds.min.getDate());
        var defaults = o.defaultValues || o.bounds;
        function toDays(d) { return Math.round((new Date(d.getFullYear(), d.getMonth(), d.getDate()) - start) / dayMs); }
        function toDate(days) { return new Date(start.getFullYear(), start.getMonth(), start.getDate() + days); }
        return this.each(function () {
            var el = $(this).addClass('ui-rangeSlider').empty();
            var labels = $('<div class="ui-rangeSlider-labels"></div>');
            var minLabel = $('<span class="ui-rangeSlider-label ui-rangeSlider-leftLabel"></span>').appendTo(labels);
            var maxLabel = $('<span class="ui-rangeSlider-label ui-rangeSlider-rightLabel"></span>').appendTo(labels);
            var bar = $('<div class="ui-rangeSlider-bar"></div>');
            el.append(labels, bar);
            function show(values) {
                minLabel.text(o.formatter(toDate(values[0])));
                maxLabel.text(o.formatter(toDate(values[1])));
            }
            bar.slider({
                range: true, min: 0, max: toDays(o.bounds.max), step: o.step.days || 1,
                values: [toDays(defaults.min), toDays(defaults.max)],
                slide: function (e, ui) { show(ui.values); },
                change: function (e, ui) {
                    show(ui.values);
                    if (e.originalEvent) el.trigger('valuesChanged', { values: { min: toDate(ui.values[0]), max: toDate(ui.values[1]) } });
                }
            });
            show(bar.slider('values'));
        });
    };
})(jQuery);
