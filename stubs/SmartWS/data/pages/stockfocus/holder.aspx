<html>
<head><title>Stock Focus: Holder {symbol}</title></head>
<body>
<h1>Holder: {symbol}</h1>
<p>The major shareholders at the last book closing and their share of the listed shares.</p>
<table>
{holder}</table>
</body>
</html>
