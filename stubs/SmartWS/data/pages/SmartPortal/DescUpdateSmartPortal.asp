<html>
<head><title>What's New</title></head>
<body>
<h1>What's New in version {version}</h1>
<p>Welcome, {user_id}.</p>
<ul>
<li>Top 30 Active, Ticker and Bid/Offer open with the start template.</li>
<li>Smart Alert reconnects on its own.</li>
</ul>
</body>
</html>
