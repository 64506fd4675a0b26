/*
 * The editor's own client helpers (~/js/jquery.ak.js), built on jQuery and jQuery UI: the members the pages, masters
 * and helpers call, each doing what its callers show.
 */
(function ($) {
    'use strict';

    // The site root, from this script's own address (".../js/jquery.ak.js"), so that images resolve from any page.
    var script = document.currentScript || $('script[src*="jquery.ak.js"]').get(-1);
    var siteRoot = script ? script.src.replace(/js\/jquery\.ak\.js.*$/, '') : '../../';

    // '{0} of {1}'.format(a, b): each {n} becomes the n-th argument.
    String.prototype.format = function () {
        var args = arguments;
        return this.replace(/\{(\d+)\}/g, function (match, index) {
            return typeof args[index] === 'undefined' ? match : args[index];
        });
    };

    // The characters each input filter lets through (the numbers are Helpers.Scripts.InputFilterType); any other type,
    // 0 (Text) among them, takes every character.
    var filters = {
        1: /[^0-9.,\-]/g,           // Numbers
        2: /[^0-9]/g,               // Digits
        3: /[^0-9\-]/g,             // integer
        4: /[^0-9.,\-]/g,           // DOUBLE
        5: /[^0-9.\/\-: ]/g,        // Calendar
        6: /[<>"|?*\u0000-\u001f]/g // FullPathChars
    };
    var minInt32 = -2147483648, maxInt32 = 2147483647;

    $.fn.ak_InputFilter = function (type) {
        type = parseInt(type, 10);
        if (type === 7) {           // MinMax32: an integer within Int32
            return this.on('input', function () {
                var value = this.value.replace(filters[3], '');
                var number = parseInt(value, 10);
                if (!isNaN(number)) value = String(Math.min(maxInt32, Math.max(minInt32, number)));
                if (value !== this.value) this.value = value;
            });
        }
        var disallowed = filters[type];
        if (!disallowed) return this;
        return this.on('input', function () {
            var value = this.value.replace(disallowed, '');
            if (value !== this.value) this.value = value;
        });
    };

    // A message dialog; with autoClose it closes by itself after the seconds given (3 when none are given).
    window.akDialogShow = function (html, autoClose, seconds) {
        var box = $('<div class="akDialog"></div>').html(html).appendTo('body');
        box.dialog({
            modal: true, width: 400,
            buttons: { 'OK': function () { $(this).dialog('close'); } },
            close: function () { box.remove(); }
        });
        if (autoClose) setTimeout(function () { if (box.is(':ui-dialog') && box.dialog('isOpen')) box.dialog('close'); }, (seconds || 3) * 1000);
        return box;
    };

    // The loading screen over the page while a request runs; it goes away after the seconds given (when above 0),
    // for a request that answers with a download and leaves the page as it is.
    window.akLoadingShow = function (text, seconds) {
        $('.akLoading').remove();
        var box = $('<div class="akLoading"></div>')
            .css({ position: 'fixed', left: 0, top: 0, right: 0, bottom: 0, zIndex: 20000, background: 'rgba(255,255,255,0.7)', textAlign: 'center', paddingTop: '20%' })
            .append($('<img alt="">').attr('src', siteRoot + 'skins/default/images/loading48.gif'))
            .append($('<div></div>').html(text || ''))
            .appendTo('body');
        if (seconds > 0) setTimeout(function () { box.remove(); }, seconds * 1000);
        return box;
    };

    // Locks an element (no clicks reach it) and marks it with the class given; ak_unlockObject undoes it.
    $.fn.ak_lockObject = function (cssClass) {
        return this.addClass(cssClass || 'ak_locked').css({ pointerEvents: 'none', opacity: 0.4 });
    };
    $.fn.ak_unlockObject = function (cssClass) {
        return this.removeClass(cssClass || 'ak_locked').css({ pointerEvents: '', opacity: '' });
    };

    // Keeps the element at the top of the window while the page scrolls.
    $.fn.ak_FixObjScroll = function () {
        return this.css({ position: 'sticky', top: 0, zIndex: 1000 });
    };

    // Menu images: each image's title becomes a caption under it while the pointer is over it, the image fading.
    $.fn.ak_ImageTitleHover = function (options) {
        var o = $.extend({
            $class_nav_wrapper: 'nav_wrapper', $class_nav_caption: 'nav_caption',
            $fade_opacity: 0.5, $fade_speed: 500, $caption_margin: 26, $caption_speed: 500
        }, options);
        return this.each(function () {
            var img = $(this);
            var caption = $('<div></div>').addClass(o.$class_nav_caption).text(img.attr('title') || '').hide();
            img.wrap($('<div></div>').addClass(o.$class_nav_wrapper)).after(caption);
            img.parent().hover(function () {
                img.stop().fadeTo(o.$fade_speed, o.$fade_opacity);
                caption.stop(true, true).css('margin-top', o.$caption_margin / 2).show().animate({ marginTop: 0 }, o.$caption_speed);
            }, function () {
                img.stop().fadeTo(o.$fade_speed, 1);
                caption.stop(true, true).hide();
            });
        });
    };

    // Places an element in the middle of the window (the login box); resize places it again.
    window.systemObject = {
        center: function (el) {
            el = $(el);
            el.css({
                position: 'absolute',
                left: Math.max(0, ($(window).width() - el.outerWidth()) / 2) + 'px',
                top: Math.max(0, ($(window).height() - el.outerHeight()) / 2) + 'px'
            });
        },
        resize: function (el) { this.center(el); }
    };
})(jQuery);
