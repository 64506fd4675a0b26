/*
 * Stands in for the jQuery plugin "imageradio" (~/js/jquery.imageradio.js), which no package registry serves:
 * $(container).imageradio() shows each radio button inside the container as an image. The input's class holds an object
 * literal {src, checked, hover, title}: the image of the button (src), of the chosen one (checked), under the pointer
 * (hover), and its title. A click on the image chooses the radio button.
 */
(function ($) {
    'use strict';
    $.fn.imageradio = function () {
        return this.each(function () {
            var radios = $(this).find('input[type=radio]');
            radios.each(function () {
                var radio = $(this), o;
                try { o = (new Function('return ' + radio.attr('class') + ';'))(); } catch (e) { return; }
                if (!o || !o.src) return;
                var img = $('<img alt="">').attr('title', o.title || '').css('cursor', 'pointer');
                radio.data('imageradio', { img: img, o: o }).hide().after(img);
                img.on('click', function () { radio.prop('checked', true).trigger('change'); })
                   .on('mouseenter', function () { if (!radio.prop('checked')) img.attr('src', o.hover || o.src); })
                   .on('mouseleave', function () { show(radio); });
            });
            function show(radio) {
                var d = radio.data('imageradio');
                if (d) d.img.attr('src', radio.prop('checked') ? (d.o.checked || d.o.src) : d.o.src);
            }
            radios.on('change', function () { radios.each(function () { show($(this)); }); });
            radios.each(function () { show($(this)); });
        });
    };
})(jQuery);
