// Firma dibujada: el lienzo canvas.firma de la página, con ratón o toque.
(function () {
    var lienzo, ctx, dibujando = false, dibujado = false;

    function punto(e) {
        var r = lienzo.getBoundingClientRect(), t = e.touches ? e.touches[0] : e;
        return { x: t.clientX - r.left, y: t.clientY - r.top };
    }
    function empezar(e) {
        var p = punto(e);
        dibujando = true;
        ctx.beginPath();
        ctx.moveTo(p.x, p.y);
        e.preventDefault();
    }
    function mover(e) {
        if (!dibujando) { return; }
        var p = punto(e);
        ctx.lineTo(p.x, p.y);
        ctx.stroke();
        dibujado = true;
        e.preventDefault();
    }
    function terminar() { dibujando = false; }

    // Prepara el lienzo; se llama en cada carga de la página.
    window.s_iniciarFirma = function () {
        lienzo = document.querySelector('canvas.firma');
        if (!lienzo || lienzo.getAttribute('data-lista')) { return; }
        lienzo.setAttribute('data-lista', '1');
        ctx = lienzo.getContext('2d');
        ctx.lineWidth = 2;
        ctx.lineCap = 'round';
        lienzo.addEventListener('mousedown', empezar);
        lienzo.addEventListener('mousemove', mover);
        window.addEventListener('mouseup', terminar);
        lienzo.addEventListener('touchstart', empezar, { passive: false });
        lienzo.addEventListener('touchmove', mover, { passive: false });
        lienzo.addEventListener('touchend', terminar);
    };

    // Pone el dibujo en el campo oculto como data:image/png;base64,...; vacío si no se dibujó.
    window.save = function (idOculto) {
        var oculto = document.getElementById(idOculto);
        if (oculto) { oculto.value = (lienzo && dibujado) ? lienzo.toDataURL('image/png') : ''; }
    };

    window.limpiarFirma = function () {
        if (!ctx) { return; }
        ctx.clearRect(0, 0, lienzo.width, lienzo.height);
        dibujado = false;
    };
})();
